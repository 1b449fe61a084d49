Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Video playlists", 5, 5)
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Audio playlists", 4, 4)
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.tssServerInfo = New System.Windows.Forms.ToolStripStatusLabel
        Me.tssServer = New System.Windows.Forms.ToolStripStatusLabel
        Me.ToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar
        Me.ToolStripPlayersNewGroup = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuPlayers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripPlayerNewPlayer = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripPlayersOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemAssignments = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemPlayersLogging = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemPlayersSpecialActions = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemSynchronizeFolder = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemPlayersStartViewer = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemPlayersStopViewer = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemPlayersRestartSoftware = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemPlayersShutdown = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemPlayersReboot = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripPlayersDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuPlaylists = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripPlaylistsNewPlaylist = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripPlaylistsOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripPlaylistsDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripFlowPanel = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.AllPlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ActivePlayersOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemSize1x = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemSize2x = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemSize3x = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemSize4x = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemSize5x = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStripMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStripMainSave = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainClose = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStripMainCloseAllBut = New System.Windows.Forms.ToolStripMenuItem
        Me.tmrUpdateThumbnails = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStripOutputTabs = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripOutputTabsClose = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer
        Me.SplitContainerTop = New System.Windows.Forms.SplitContainer
        Me.TabControlExplorer = New System.Windows.Forms.TabControl
        Me.TabPlayers = New System.Windows.Forms.TabPage
        Me.tvPlayers = New System.Windows.Forms.TreeView
        Me.ImageListIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPlaylists = New System.Windows.Forms.TabPage
        Me.tvPlaylists = New System.Windows.Forms.TreeView
        Me.TabTickers = New System.Windows.Forms.TabPage
        Me.tvTickers = New System.Windows.Forms.TreeView
        Me.ContextMenuTickers = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripTickersNewticker = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTickersOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTickersDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.SplitContainerMiddleRight = New System.Windows.Forms.SplitContainer
        Me.TabControlMain = New System.Windows.Forms.TabControl
        Me.TabPageStart = New System.Windows.Forms.TabPage
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.Label1 = New System.Windows.Forms.Label
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
        Me.LinkLabelAddANewPlayer = New System.Windows.Forms.LinkLabel
        Me.LinkLabelCreateAPlaylist = New System.Windows.Forms.LinkLabel
        Me.LinkLabelAddAssignment = New System.Windows.Forms.LinkLabel
        Me.LinkLabelAssignVideoSignal = New System.Windows.Forms.LinkLabel
        Me.LinkLabelAddNewTicker = New System.Windows.Forms.LinkLabel
        Me.LinkLabelAssignTicker = New System.Windows.Forms.LinkLabel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.TabControlOutputs = New System.Windows.Forms.TabControl
        Me.TabSchedulerOutput = New System.Windows.Forms.TabPage
        Me.OutputWindowApplication = New ValneRio.mileLio.OutputWindow
        Me.TabServerOutput = New System.Windows.Forms.TabPage
        Me.OutputServerApplication = New ValneRio.mileLio.OutputWindow
        Me.TabErrors = New System.Windows.Forms.TabPage
        Me.OutputWindowErrors = New ValneRio.mileLio.OutputWindow
        Me.Ribbon1 = New Janus.Windows.Ribbon.Ribbon
        Me.DropDownCommandExit = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandServerConnection = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommand9 = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandNew = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandNewPlayer = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandNewGroup = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandNewPlaylist = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandNewAssignment = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandOpen = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandSave = New Janus.Windows.Ribbon.DropDownCommand
        Me.SeparatorCommand2 = New Janus.Windows.Ribbon.SeparatorCommand
        Me.DropDownCommandClose = New Janus.Windows.Ribbon.DropDownCommand
        Me.RibbonTab1 = New Janus.Windows.Ribbon.RibbonTab
        Me.RibbonGroup1 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandFileConnect = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandFileDisconnect = New Janus.Windows.Ribbon.ButtonCommand
        Me.RibbonGroup6 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandServerOptions = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandTelevisionOptions = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandLicenses = New Janus.Windows.Ribbon.ButtonCommand
        Me.RibbonGroup10 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandUsage = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandMailAlerts = New Janus.Windows.Ribbon.ButtonCommand
        Me.RibbonGroup7 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandDistributeNewSoftware = New Janus.Windows.Ribbon.ButtonCommand
        Me.RibbonGroup3 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandWebsite = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandHelp = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandCheckForUpdates = New Janus.Windows.Ribbon.ButtonCommand
        Me.RibbonGroup5 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandAbout = New Janus.Windows.Ribbon.ButtonCommand
        Me.RibbonTab4 = New Janus.Windows.Ribbon.RibbonTab
        Me.RibbonGroup9 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandNewPlayer = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandNewGroup = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandNewPlaylist = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandNewTicker = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandNewPlaylistAssignment = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandNewTelevisionAssignment = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandNewTickerAssignment = New Janus.Windows.Ribbon.ButtonCommand
        Me.RibbonGroup4 = New Janus.Windows.Ribbon.RibbonGroup
        Me.DropDownCommandOpenPlayers = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandOpenGroups = New Janus.Windows.Ribbon.DropDownCommand
        Me.DropDownCommandOpenPlaylists = New Janus.Windows.Ribbon.DropDownCommand
        Me.RibbonGroup2 = New Janus.Windows.Ribbon.RibbonGroup
        Me.ButtonCommandViewPlayers = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandViewPlaylists = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommandViewTickers = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommand2 = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommand3 = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommand5 = New Janus.Windows.Ribbon.ButtonCommand
        Me.ButtonCommand6 = New Janus.Windows.Ribbon.ButtonCommand
        Me.StatusStrip.SuspendLayout()
        Me.ContextMenuPlayers.SuspendLayout()
        Me.ContextMenuPlaylists.SuspendLayout()
        Me.ContextMenuStripFlowPanel.SuspendLayout()
        Me.ContextMenuStripMain.SuspendLayout()
        Me.ContextMenuStripOutputTabs.SuspendLayout()
        Me.PanelMain.SuspendLayout()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.Panel2.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        Me.SplitContainerTop.Panel1.SuspendLayout()
        Me.SplitContainerTop.Panel2.SuspendLayout()
        Me.SplitContainerTop.SuspendLayout()
        Me.TabControlExplorer.SuspendLayout()
        Me.TabPlayers.SuspendLayout()
        Me.TabPlaylists.SuspendLayout()
        Me.TabTickers.SuspendLayout()
        Me.ContextMenuTickers.SuspendLayout()
        Me.SplitContainerMiddleRight.Panel1.SuspendLayout()
        Me.SplitContainerMiddleRight.Panel2.SuspendLayout()
        Me.SplitContainerMiddleRight.SuspendLayout()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageStart.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TabControlOutputs.SuspendLayout()
        Me.TabSchedulerOutput.SuspendLayout()
        Me.TabServerOutput.SuspendLayout()
        Me.TabErrors.SuspendLayout()
        CType(Me.Ribbon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotifyIcon
        '
        Me.NotifyIcon.Text = "NotifyIcon1"
        Me.NotifyIcon.Visible = True
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssServerInfo, Me.tssServer, Me.ToolStripProgressBar})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 566)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(720, 26)
        Me.StatusStrip.TabIndex = 9
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'tssServerInfo
        '
        Me.tssServerInfo.AutoSize = False
        Me.tssServerInfo.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.tssServerInfo.Name = "tssServerInfo"
        Me.tssServerInfo.Size = New System.Drawing.Size(200, 21)
        Me.tssServerInfo.Text = "Server unknown"
        '
        'tssServer
        '
        Me.tssServer.AutoSize = False
        Me.tssServer.Name = "tssServer"
        Me.tssServer.Size = New System.Drawing.Size(200, 21)
        Me.tssServer.Text = "Status unknown"
        '
        'ToolStripProgressBar
        '
        Me.ToolStripProgressBar.Name = "ToolStripProgressBar"
        Me.ToolStripProgressBar.Size = New System.Drawing.Size(100, 20)
        Me.ToolStripProgressBar.Visible = False
        '
        'ToolStripPlayersNewGroup
        '
        Me.ToolStripPlayersNewGroup.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ToolStripPlayersNewGroup.Name = "ToolStripPlayersNewGroup"
        Me.ToolStripPlayersNewGroup.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripPlayersNewGroup.Text = "New group"
        '
        'ContextMenuPlayers
        '
        Me.ContextMenuPlayers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripPlayersNewGroup, Me.ToolStripPlayerNewPlayer, Me.ToolStripSeparator2, Me.ToolStripPlayersOpen, Me.ToolStripMenuItemAssignments, Me.ToolStripSeparator5, Me.ToolStripMenuItemPlayersLogging, Me.ToolStripMenuItemPlayersSpecialActions, Me.ToolStripSeparator6, Me.ToolStripPlayersDelete})
        Me.ContextMenuPlayers.Name = "ContextMenuStripExplorer"
        Me.ContextMenuPlayers.Size = New System.Drawing.Size(153, 176)
        '
        'ToolStripPlayerNewPlayer
        '
        Me.ToolStripPlayerNewPlayer.Name = "ToolStripPlayerNewPlayer"
        Me.ToolStripPlayerNewPlayer.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripPlayerNewPlayer.Text = "New player"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripPlayersOpen
        '
        Me.ToolStripPlayersOpen.Enabled = False
        Me.ToolStripPlayersOpen.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ToolStripPlayersOpen.Name = "ToolStripPlayersOpen"
        Me.ToolStripPlayersOpen.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripPlayersOpen.Text = "Open"
        '
        'ToolStripMenuItemAssignments
        '
        Me.ToolStripMenuItemAssignments.Enabled = False
        Me.ToolStripMenuItemAssignments.Name = "ToolStripMenuItemAssignments"
        Me.ToolStripMenuItemAssignments.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemAssignments.Text = "Assignments"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripMenuItemPlayersLogging
        '
        Me.ToolStripMenuItemPlayersLogging.Enabled = False
        Me.ToolStripMenuItemPlayersLogging.Name = "ToolStripMenuItemPlayersLogging"
        Me.ToolStripMenuItemPlayersLogging.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemPlayersLogging.Text = "View activity"
        '
        'ToolStripMenuItemPlayersSpecialActions
        '
        Me.ToolStripMenuItemPlayersSpecialActions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSynchronizeFolder, Me.ToolStripSeparator1, Me.ToolStripMenuItemPlayersStartViewer, Me.ToolStripMenuItemPlayersStopViewer, Me.ToolStripSeparator3, Me.ToolStripMenuItemPlayersRestartSoftware, Me.ToolStripMenuItemPlayersShutdown, Me.ToolStripMenuItemPlayersReboot})
        Me.ToolStripMenuItemPlayersSpecialActions.Enabled = False
        Me.ToolStripMenuItemPlayersSpecialActions.Name = "ToolStripMenuItemPlayersSpecialActions"
        Me.ToolStripMenuItemPlayersSpecialActions.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripMenuItemPlayersSpecialActions.Text = "Special actions"
        '
        'ToolStripMenuItemSynchronizeFolder
        '
        Me.ToolStripMenuItemSynchronizeFolder.Enabled = False
        Me.ToolStripMenuItemSynchronizeFolder.Name = "ToolStripMenuItemSynchronizeFolder"
        Me.ToolStripMenuItemSynchronizeFolder.Size = New System.Drawing.Size(172, 22)
        Me.ToolStripMenuItemSynchronizeFolder.Text = "Synchronize folder"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(169, 6)
        '
        'ToolStripMenuItemPlayersStartViewer
        '
        Me.ToolStripMenuItemPlayersStartViewer.Enabled = False
        Me.ToolStripMenuItemPlayersStartViewer.Name = "ToolStripMenuItemPlayersStartViewer"
        Me.ToolStripMenuItemPlayersStartViewer.Size = New System.Drawing.Size(172, 22)
        Me.ToolStripMenuItemPlayersStartViewer.Text = "Start viewer"
        '
        'ToolStripMenuItemPlayersStopViewer
        '
        Me.ToolStripMenuItemPlayersStopViewer.Enabled = False
        Me.ToolStripMenuItemPlayersStopViewer.Name = "ToolStripMenuItemPlayersStopViewer"
        Me.ToolStripMenuItemPlayersStopViewer.Size = New System.Drawing.Size(172, 22)
        Me.ToolStripMenuItemPlayersStopViewer.Text = "Stop viewer"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(169, 6)
        '
        'ToolStripMenuItemPlayersRestartSoftware
        '
        Me.ToolStripMenuItemPlayersRestartSoftware.Enabled = False
        Me.ToolStripMenuItemPlayersRestartSoftware.Name = "ToolStripMenuItemPlayersRestartSoftware"
        Me.ToolStripMenuItemPlayersRestartSoftware.Size = New System.Drawing.Size(172, 22)
        Me.ToolStripMenuItemPlayersRestartSoftware.Text = "Restart software"
        '
        'ToolStripMenuItemPlayersShutdown
        '
        Me.ToolStripMenuItemPlayersShutdown.Enabled = False
        Me.ToolStripMenuItemPlayersShutdown.Name = "ToolStripMenuItemPlayersShutdown"
        Me.ToolStripMenuItemPlayersShutdown.Size = New System.Drawing.Size(172, 22)
        Me.ToolStripMenuItemPlayersShutdown.Text = "Shutdown"
        '
        'ToolStripMenuItemPlayersReboot
        '
        Me.ToolStripMenuItemPlayersReboot.Enabled = False
        Me.ToolStripMenuItemPlayersReboot.Name = "ToolStripMenuItemPlayersReboot"
        Me.ToolStripMenuItemPlayersReboot.Size = New System.Drawing.Size(172, 22)
        Me.ToolStripMenuItemPlayersReboot.Text = "Reboot"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripPlayersDelete
        '
        Me.ToolStripPlayersDelete.Enabled = False
        Me.ToolStripPlayersDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ToolStripPlayersDelete.Name = "ToolStripPlayersDelete"
        Me.ToolStripPlayersDelete.ShortcutKeyDisplayString = "Del"
        Me.ToolStripPlayersDelete.Size = New System.Drawing.Size(152, 22)
        Me.ToolStripPlayersDelete.Text = "Delete"
        '
        'ContextMenuPlaylists
        '
        Me.ContextMenuPlaylists.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripPlaylistsNewPlaylist, Me.ToolStripPlaylistsOpen, Me.ToolStripPlaylistsDelete})
        Me.ContextMenuPlaylists.Name = "ContextMenuStripExplorer"
        Me.ContextMenuPlaylists.Size = New System.Drawing.Size(139, 70)
        '
        'ToolStripPlaylistsNewPlaylist
        '
        Me.ToolStripPlaylistsNewPlaylist.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ToolStripPlaylistsNewPlaylist.Name = "ToolStripPlaylistsNewPlaylist"
        Me.ToolStripPlaylistsNewPlaylist.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripPlaylistsNewPlaylist.Text = "New playlist"
        '
        'ToolStripPlaylistsOpen
        '
        Me.ToolStripPlaylistsOpen.Enabled = False
        Me.ToolStripPlaylistsOpen.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ToolStripPlaylistsOpen.Name = "ToolStripPlaylistsOpen"
        Me.ToolStripPlaylistsOpen.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripPlaylistsOpen.Text = "Open"
        '
        'ToolStripPlaylistsDelete
        '
        Me.ToolStripPlaylistsDelete.Enabled = False
        Me.ToolStripPlaylistsDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ToolStripPlaylistsDelete.Name = "ToolStripPlaylistsDelete"
        Me.ToolStripPlaylistsDelete.ShortcutKeyDisplayString = "Del"
        Me.ToolStripPlaylistsDelete.Size = New System.Drawing.Size(138, 22)
        Me.ToolStripPlaylistsDelete.Text = "Delete"
        '
        'ContextMenuStripFlowPanel
        '
        Me.ContextMenuStripFlowPanel.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.ToolStripMenuItem2, Me.ToolStripMenuItem1})
        Me.ContextMenuStripFlowPanel.Name = "ContextMenuStripFlowPanel"
        Me.ContextMenuStripFlowPanel.Size = New System.Drawing.Size(172, 70)
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(171, 22)
        Me.ToolStripMenuItem3.Text = "Sort alphabetically"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllPlayersToolStripMenuItem, Me.ActivePlayersOnlyToolStripMenuItem})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(171, 22)
        Me.ToolStripMenuItem2.Text = "Show"
        '
        'AllPlayersToolStripMenuItem
        '
        Me.AllPlayersToolStripMenuItem.Name = "AllPlayersToolStripMenuItem"
        Me.AllPlayersToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.AllPlayersToolStripMenuItem.Text = "All players"
        '
        'ActivePlayersOnlyToolStripMenuItem
        '
        Me.ActivePlayersOnlyToolStripMenuItem.Name = "ActivePlayersOnlyToolStripMenuItem"
        Me.ActivePlayersOnlyToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ActivePlayersOnlyToolStripMenuItem.Text = "Active players only"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemSize1x, Me.ToolStripMenuItemSize2x, Me.ToolStripMenuItemSize3x, Me.ToolStripMenuItemSize4x, Me.ToolStripMenuItemSize5x})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
        Me.ToolStripMenuItem1.Text = "Thumbnail size"
        '
        'ToolStripMenuItemSize1x
        '
        Me.ToolStripMenuItemSize1x.Name = "ToolStripMenuItemSize1x"
        Me.ToolStripMenuItemSize1x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemSize1x.Text = "1x"
        '
        'ToolStripMenuItemSize2x
        '
        Me.ToolStripMenuItemSize2x.Name = "ToolStripMenuItemSize2x"
        Me.ToolStripMenuItemSize2x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemSize2x.Text = "2x"
        '
        'ToolStripMenuItemSize3x
        '
        Me.ToolStripMenuItemSize3x.Name = "ToolStripMenuItemSize3x"
        Me.ToolStripMenuItemSize3x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemSize3x.Text = "3x"
        '
        'ToolStripMenuItemSize4x
        '
        Me.ToolStripMenuItemSize4x.Name = "ToolStripMenuItemSize4x"
        Me.ToolStripMenuItemSize4x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemSize4x.Text = "4x"
        '
        'ToolStripMenuItemSize5x
        '
        Me.ToolStripMenuItemSize5x.Name = "ToolStripMenuItemSize5x"
        Me.ToolStripMenuItemSize5x.Size = New System.Drawing.Size(85, 22)
        Me.ToolStripMenuItemSize5x.Text = "5x"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ContextMenuStripMain
        '
        Me.ContextMenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuStripMainSave, Me.ContextMenuStripMainClose, Me.ContextMenuStripMainCloseAllBut})
        Me.ContextMenuStripMain.Name = "ContextMenuStripMain"
        Me.ContextMenuStripMain.Size = New System.Drawing.Size(165, 70)
        '
        'ContextMenuStripMainSave
        '
        Me.ContextMenuStripMainSave.Name = "ContextMenuStripMainSave"
        Me.ContextMenuStripMainSave.Size = New System.Drawing.Size(164, 22)
        Me.ContextMenuStripMainSave.Text = "Save"
        '
        'ContextMenuStripMainClose
        '
        Me.ContextMenuStripMainClose.Name = "ContextMenuStripMainClose"
        Me.ContextMenuStripMainClose.Size = New System.Drawing.Size(164, 22)
        Me.ContextMenuStripMainClose.Text = "Close"
        '
        'ContextMenuStripMainCloseAllBut
        '
        Me.ContextMenuStripMainCloseAllBut.Name = "ContextMenuStripMainCloseAllBut"
        Me.ContextMenuStripMainCloseAllBut.Size = New System.Drawing.Size(164, 22)
        Me.ContextMenuStripMainCloseAllBut.Text = "Close Other Tabs"
        '
        'tmrUpdateThumbnails
        '
        Me.tmrUpdateThumbnails.Enabled = True
        Me.tmrUpdateThumbnails.Interval = 1000
        '
        'ContextMenuStripOutputTabs
        '
        Me.ContextMenuStripOutputTabs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripOutputTabsClose})
        Me.ContextMenuStripOutputTabs.Name = "ContextMenuStripOutputTabs"
        Me.ContextMenuStripOutputTabs.Size = New System.Drawing.Size(104, 26)
        '
        'ToolStripOutputTabsClose
        '
        Me.ToolStripOutputTabsClose.Name = "ToolStripOutputTabsClose"
        Me.ToolStripOutputTabsClose.Size = New System.Drawing.Size(103, 22)
        Me.ToolStripOutputTabsClose.Text = "Close"
        '
        'PanelMain
        '
        Me.PanelMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelMain.Controls.Add(Me.SplitContainerMain)
        Me.PanelMain.Location = New System.Drawing.Point(5, 160)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(708, 390)
        Me.PanelMain.TabIndex = 10
        '
        'SplitContainerMain
        '
        Me.SplitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerMain.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerMain.Name = "SplitContainerMain"
        Me.SplitContainerMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.Controls.Add(Me.SplitContainerTop)
        '
        'SplitContainerMain.Panel2
        '
        Me.SplitContainerMain.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerMain.Panel2.Controls.Add(Me.TabControlOutputs)
        Me.SplitContainerMain.Size = New System.Drawing.Size(708, 390)
        Me.SplitContainerMain.SplitterDistance = 301
        Me.SplitContainerMain.TabIndex = 0
        Me.SplitContainerMain.TabStop = False
        '
        'SplitContainerTop
        '
        Me.SplitContainerTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerTop.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerTop.Name = "SplitContainerTop"
        '
        'SplitContainerTop.Panel1
        '
        Me.SplitContainerTop.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerTop.Panel1.Controls.Add(Me.TabControlExplorer)
        '
        'SplitContainerTop.Panel2
        '
        Me.SplitContainerTop.Panel2.Controls.Add(Me.SplitContainerMiddleRight)
        Me.SplitContainerTop.Size = New System.Drawing.Size(708, 301)
        Me.SplitContainerTop.SplitterDistance = 158
        Me.SplitContainerTop.TabIndex = 0
        Me.SplitContainerTop.TabStop = False
        '
        'TabControlExplorer
        '
        Me.TabControlExplorer.Controls.Add(Me.TabPlayers)
        Me.TabControlExplorer.Controls.Add(Me.TabPlaylists)
        Me.TabControlExplorer.Controls.Add(Me.TabTickers)
        Me.TabControlExplorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlExplorer.Enabled = False
        Me.TabControlExplorer.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlExplorer.Location = New System.Drawing.Point(0, 0)
        Me.TabControlExplorer.Name = "TabControlExplorer"
        Me.TabControlExplorer.SelectedIndex = 0
        Me.TabControlExplorer.Size = New System.Drawing.Size(158, 301)
        Me.TabControlExplorer.TabIndex = 1
        '
        'TabPlayers
        '
        Me.TabPlayers.BackColor = System.Drawing.SystemColors.Window
        Me.TabPlayers.Controls.Add(Me.tvPlayers)
        Me.TabPlayers.Location = New System.Drawing.Point(4, 22)
        Me.TabPlayers.Name = "TabPlayers"
        Me.TabPlayers.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPlayers.Size = New System.Drawing.Size(150, 275)
        Me.TabPlayers.TabIndex = 0
        Me.TabPlayers.Text = "Players"
        '
        'tvPlayers
        '
        Me.tvPlayers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvPlayers.BackColor = System.Drawing.SystemColors.Window
        Me.tvPlayers.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvPlayers.ContextMenuStrip = Me.ContextMenuPlayers
        Me.tvPlayers.ImageIndex = 1
        Me.tvPlayers.ImageList = Me.ImageListIcons
        Me.tvPlayers.Location = New System.Drawing.Point(6, 6)
        Me.tvPlayers.Name = "tvPlayers"
        Me.tvPlayers.SelectedImageIndex = 0
        Me.tvPlayers.ShowRootLines = False
        Me.tvPlayers.Size = New System.Drawing.Size(138, 262)
        Me.tvPlayers.TabIndex = 0
        '
        'ImageListIcons
        '
        Me.ImageListIcons.ImageStream = CType(resources.GetObject("ImageListIcons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListIcons.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListIcons.Images.SetKeyName(0, "Group")
        Me.ImageListIcons.Images.SetKeyName(1, "Playlist")
        Me.ImageListIcons.Images.SetKeyName(2, "Player")
        Me.ImageListIcons.Images.SetKeyName(3, "Ticker")
        Me.ImageListIcons.Images.SetKeyName(4, "Audio")
        Me.ImageListIcons.Images.SetKeyName(5, "Video")
        '
        'TabPlaylists
        '
        Me.TabPlaylists.BackColor = System.Drawing.SystemColors.Window
        Me.TabPlaylists.Controls.Add(Me.tvPlaylists)
        Me.TabPlaylists.Location = New System.Drawing.Point(4, 22)
        Me.TabPlaylists.Name = "TabPlaylists"
        Me.TabPlaylists.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPlaylists.Size = New System.Drawing.Size(150, 275)
        Me.TabPlaylists.TabIndex = 1
        Me.TabPlaylists.Text = "Playlists"
        '
        'tvPlaylists
        '
        Me.tvPlaylists.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvPlaylists.BackColor = System.Drawing.SystemColors.Window
        Me.tvPlaylists.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvPlaylists.ContextMenuStrip = Me.ContextMenuPlaylists
        Me.tvPlaylists.ImageIndex = 0
        Me.tvPlaylists.ImageList = Me.ImageListIcons
        Me.tvPlaylists.Location = New System.Drawing.Point(6, 6)
        Me.tvPlaylists.Name = "tvPlaylists"
        TreeNode1.ImageIndex = 5
        TreeNode1.Name = "NodeVideo"
        TreeNode1.SelectedImageIndex = 5
        TreeNode1.Text = "Video playlists"
        TreeNode2.ImageIndex = 4
        TreeNode2.Name = "NodeAudio"
        TreeNode2.SelectedImageIndex = 4
        TreeNode2.Text = "Audio playlists"
        Me.tvPlaylists.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Me.tvPlaylists.SelectedImageIndex = 0
        Me.tvPlaylists.ShowRootLines = False
        Me.tvPlaylists.Size = New System.Drawing.Size(139, 253)
        Me.tvPlaylists.TabIndex = 1
        '
        'TabTickers
        '
        Me.TabTickers.BackColor = System.Drawing.SystemColors.Window
        Me.TabTickers.Controls.Add(Me.tvTickers)
        Me.TabTickers.Location = New System.Drawing.Point(4, 22)
        Me.TabTickers.Name = "TabTickers"
        Me.TabTickers.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTickers.Size = New System.Drawing.Size(150, 275)
        Me.TabTickers.TabIndex = 2
        Me.TabTickers.Text = "Tickers"
        '
        'tvTickers
        '
        Me.tvTickers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvTickers.BackColor = System.Drawing.SystemColors.Window
        Me.tvTickers.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvTickers.ContextMenuStrip = Me.ContextMenuTickers
        Me.tvTickers.ImageIndex = 1
        Me.tvTickers.ImageList = Me.ImageListIcons
        Me.tvTickers.Location = New System.Drawing.Point(6, 6)
        Me.tvTickers.Name = "tvTickers"
        Me.tvTickers.SelectedImageIndex = 0
        Me.tvTickers.ShowRootLines = False
        Me.tvTickers.Size = New System.Drawing.Size(139, 253)
        Me.tvTickers.TabIndex = 1
        '
        'ContextMenuTickers
        '
        Me.ContextMenuTickers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTickersNewticker, Me.ToolStripTickersOpen, Me.ToolStripTickersDelete})
        Me.ContextMenuTickers.Name = "ContextMenuTickers"
        Me.ContextMenuTickers.Size = New System.Drawing.Size(132, 70)
        '
        'ToolStripTickersNewticker
        '
        Me.ToolStripTickersNewticker.Name = "ToolStripTickersNewticker"
        Me.ToolStripTickersNewticker.Size = New System.Drawing.Size(131, 22)
        Me.ToolStripTickersNewticker.Text = "New ticker"
        '
        'ToolStripTickersOpen
        '
        Me.ToolStripTickersOpen.Enabled = False
        Me.ToolStripTickersOpen.Name = "ToolStripTickersOpen"
        Me.ToolStripTickersOpen.Size = New System.Drawing.Size(131, 22)
        Me.ToolStripTickersOpen.Text = "Open"
        '
        'ToolStripTickersDelete
        '
        Me.ToolStripTickersDelete.Enabled = False
        Me.ToolStripTickersDelete.Name = "ToolStripTickersDelete"
        Me.ToolStripTickersDelete.ShortcutKeyDisplayString = "Del"
        Me.ToolStripTickersDelete.Size = New System.Drawing.Size(131, 22)
        Me.ToolStripTickersDelete.Text = "Delete"
        '
        'SplitContainerMiddleRight
        '
        Me.SplitContainerMiddleRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerMiddleRight.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerMiddleRight.Name = "SplitContainerMiddleRight"
        '
        'SplitContainerMiddleRight.Panel1
        '
        Me.SplitContainerMiddleRight.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerMiddleRight.Panel1.Controls.Add(Me.TabControlMain)
        '
        'SplitContainerMiddleRight.Panel2
        '
        Me.SplitContainerMiddleRight.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainerMiddleRight.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.SplitContainerMiddleRight.Size = New System.Drawing.Size(546, 301)
        Me.SplitContainerMiddleRight.SplitterDistance = 327
        Me.SplitContainerMiddleRight.TabIndex = 0
        Me.SplitContainerMiddleRight.TabStop = False
        '
        'TabControlMain
        '
        Me.TabControlMain.ContextMenuStrip = Me.ContextMenuStripMain
        Me.TabControlMain.Controls.Add(Me.TabPageStart)
        Me.TabControlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlMain.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlMain.Location = New System.Drawing.Point(0, 0)
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        Me.TabControlMain.Size = New System.Drawing.Size(327, 301)
        Me.TabControlMain.TabIndex = 2
        '
        'TabPageStart
        '
        Me.TabPageStart.BackColor = System.Drawing.SystemColors.Window
        Me.TabPageStart.Controls.Add(Me.SplitContainer1)
        Me.TabPageStart.Controls.Add(Me.Panel2)
        Me.TabPageStart.Location = New System.Drawing.Point(4, 22)
        Me.TabPageStart.Name = "TabPageStart"
        Me.TabPageStart.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageStart.Size = New System.Drawing.Size(319, 275)
        Me.TabPageStart.TabIndex = 0
        Me.TabPageStart.Text = "Start"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(6, 6)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.FlowLayoutPanel2)
        Me.SplitContainer1.Size = New System.Drawing.Size(307, 71)
        Me.SplitContainer1.SplitterDistance = 25
        Me.SplitContainer1.TabIndex = 2
        Me.SplitContainer1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Welcome! What do you want to do?"
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.AutoScroll = True
        Me.FlowLayoutPanel2.Controls.Add(Me.LinkLabelAddANewPlayer)
        Me.FlowLayoutPanel2.Controls.Add(Me.LinkLabelCreateAPlaylist)
        Me.FlowLayoutPanel2.Controls.Add(Me.LinkLabelAddAssignment)
        Me.FlowLayoutPanel2.Controls.Add(Me.LinkLabelAssignVideoSignal)
        Me.FlowLayoutPanel2.Controls.Add(Me.LinkLabelAddNewTicker)
        Me.FlowLayoutPanel2.Controls.Add(Me.LinkLabelAssignTicker)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(307, 42)
        Me.FlowLayoutPanel2.TabIndex = 4
        '
        'LinkLabelAddANewPlayer
        '
        Me.LinkLabelAddANewPlayer.AutoSize = True
        Me.LinkLabelAddANewPlayer.Enabled = False
        Me.LinkLabelAddANewPlayer.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelAddANewPlayer.Location = New System.Drawing.Point(3, 0)
        Me.LinkLabelAddANewPlayer.Name = "LinkLabelAddANewPlayer"
        Me.LinkLabelAddANewPlayer.Size = New System.Drawing.Size(96, 13)
        Me.LinkLabelAddANewPlayer.TabIndex = 1
        Me.LinkLabelAddANewPlayer.TabStop = True
        Me.LinkLabelAddANewPlayer.Text = "Add a new player"
        '
        'LinkLabelCreateAPlaylist
        '
        Me.LinkLabelCreateAPlaylist.AutoSize = True
        Me.LinkLabelCreateAPlaylist.Enabled = False
        Me.LinkLabelCreateAPlaylist.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelCreateAPlaylist.Location = New System.Drawing.Point(105, 0)
        Me.LinkLabelCreateAPlaylist.Name = "LinkLabelCreateAPlaylist"
        Me.LinkLabelCreateAPlaylist.Size = New System.Drawing.Size(88, 13)
        Me.LinkLabelCreateAPlaylist.TabIndex = 2
        Me.LinkLabelCreateAPlaylist.TabStop = True
        Me.LinkLabelCreateAPlaylist.Text = "Create a playlist"
        '
        'LinkLabelAddAssignment
        '
        Me.LinkLabelAddAssignment.AutoSize = True
        Me.LinkLabelAddAssignment.Enabled = False
        Me.LinkLabelAddAssignment.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelAddAssignment.Location = New System.Drawing.Point(3, 13)
        Me.LinkLabelAddAssignment.Name = "LinkLabelAddAssignment"
        Me.LinkLabelAddAssignment.Size = New System.Drawing.Size(146, 13)
        Me.LinkLabelAddAssignment.TabIndex = 3
        Me.LinkLabelAddAssignment.TabStop = True
        Me.LinkLabelAddAssignment.Text = "Assign a playlist to a player"
        '
        'LinkLabelAssignVideoSignal
        '
        Me.LinkLabelAssignVideoSignal.AutoSize = True
        Me.LinkLabelAssignVideoSignal.Enabled = False
        Me.LinkLabelAssignVideoSignal.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelAssignVideoSignal.Location = New System.Drawing.Point(3, 26)
        Me.LinkLabelAssignVideoSignal.Name = "LinkLabelAssignVideoSignal"
        Me.LinkLabelAssignVideoSignal.Size = New System.Drawing.Size(172, 13)
        Me.LinkLabelAssignVideoSignal.TabIndex = 4
        Me.LinkLabelAssignVideoSignal.TabStop = True
        Me.LinkLabelAssignVideoSignal.Text = "Assign a video signal to a player"
        '
        'LinkLabelAddNewTicker
        '
        Me.LinkLabelAddNewTicker.AutoSize = True
        Me.LinkLabelAddNewTicker.Enabled = False
        Me.LinkLabelAddNewTicker.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelAddNewTicker.Location = New System.Drawing.Point(3, 39)
        Me.LinkLabelAddNewTicker.Name = "LinkLabelAddNewTicker"
        Me.LinkLabelAddNewTicker.Size = New System.Drawing.Size(110, 13)
        Me.LinkLabelAddNewTicker.TabIndex = 5
        Me.LinkLabelAddNewTicker.TabStop = True
        Me.LinkLabelAddNewTicker.Text = "Create a news ticker"
        '
        'LinkLabelAssignTicker
        '
        Me.LinkLabelAssignTicker.AutoSize = True
        Me.LinkLabelAssignTicker.Enabled = False
        Me.LinkLabelAssignTicker.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabelAssignTicker.Location = New System.Drawing.Point(119, 39)
        Me.LinkLabelAssignTicker.Name = "LinkLabelAssignTicker"
        Me.LinkLabelAssignTicker.Size = New System.Drawing.Size(138, 13)
        Me.LinkLabelAssignTicker.TabIndex = 6
        Me.LinkLabelAssignTicker.TabStop = True
        Me.LinkLabelAssignTicker.Text = "Assign a ticker to a player"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel2.Location = New System.Drawing.Point(6, 83)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(307, 188)
        Me.Panel2.TabIndex = 1
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoScroll = True
        Me.FlowLayoutPanel1.ContextMenuStrip = Me.ContextMenuStripFlowPanel
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(307, 188)
        Me.FlowLayoutPanel1.TabIndex = 0
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.Enabled = False
        Me.PropertyGrid1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PropertyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(215, 301)
        Me.PropertyGrid1.TabIndex = 3
        '
        'TabControlOutputs
        '
        Me.TabControlOutputs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControlOutputs.ContextMenuStrip = Me.ContextMenuStripOutputTabs
        Me.TabControlOutputs.Controls.Add(Me.TabSchedulerOutput)
        Me.TabControlOutputs.Controls.Add(Me.TabServerOutput)
        Me.TabControlOutputs.Controls.Add(Me.TabErrors)
        Me.TabControlOutputs.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControlOutputs.HotTrack = True
        Me.TabControlOutputs.Location = New System.Drawing.Point(0, 0)
        Me.TabControlOutputs.Name = "TabControlOutputs"
        Me.TabControlOutputs.SelectedIndex = 0
        Me.TabControlOutputs.Size = New System.Drawing.Size(708, 85)
        Me.TabControlOutputs.TabIndex = 4
        '
        'TabSchedulerOutput
        '
        Me.TabSchedulerOutput.Controls.Add(Me.OutputWindowApplication)
        Me.TabSchedulerOutput.Location = New System.Drawing.Point(4, 22)
        Me.TabSchedulerOutput.Name = "TabSchedulerOutput"
        Me.TabSchedulerOutput.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSchedulerOutput.Size = New System.Drawing.Size(700, 59)
        Me.TabSchedulerOutput.TabIndex = 0
        Me.TabSchedulerOutput.Tag = "SCHEDULER"
        Me.TabSchedulerOutput.Text = "Scheduler"
        Me.TabSchedulerOutput.UseVisualStyleBackColor = True
        '
        'OutputWindowApplication
        '
        Me.OutputWindowApplication.AutoScroll = True
        Me.OutputWindowApplication.BackColor = System.Drawing.Color.Transparent
        Me.OutputWindowApplication.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutputWindowApplication.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputWindowApplication.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutputWindowApplication.Location = New System.Drawing.Point(3, 3)
        Me.OutputWindowApplication.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OutputWindowApplication.Name = "OutputWindowApplication"
        Me.OutputWindowApplication.OutputType = ValneRio.mileLio.OutputWindow.LoggingType.Scheduler
        Me.OutputWindowApplication.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutputWindowApplication.Size = New System.Drawing.Size(694, 53)
        Me.OutputWindowApplication.TabIndex = 0
        '
        'TabServerOutput
        '
        Me.TabServerOutput.Controls.Add(Me.OutputServerApplication)
        Me.TabServerOutput.Location = New System.Drawing.Point(4, 22)
        Me.TabServerOutput.Name = "TabServerOutput"
        Me.TabServerOutput.Padding = New System.Windows.Forms.Padding(3)
        Me.TabServerOutput.Size = New System.Drawing.Size(700, 59)
        Me.TabServerOutput.TabIndex = 1
        Me.TabServerOutput.Tag = "SERVER"
        Me.TabServerOutput.Text = "Server"
        Me.TabServerOutput.UseVisualStyleBackColor = True
        '
        'OutputServerApplication
        '
        Me.OutputServerApplication.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutputServerApplication.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputServerApplication.Location = New System.Drawing.Point(3, 3)
        Me.OutputServerApplication.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OutputServerApplication.Name = "OutputServerApplication"
        Me.OutputServerApplication.OutputType = ValneRio.mileLio.OutputWindow.LoggingType.Server
        Me.OutputServerApplication.Size = New System.Drawing.Size(694, 53)
        Me.OutputServerApplication.TabIndex = 0
        '
        'TabErrors
        '
        Me.TabErrors.BackColor = System.Drawing.Color.Transparent
        Me.TabErrors.Controls.Add(Me.OutputWindowErrors)
        Me.TabErrors.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TabErrors.Location = New System.Drawing.Point(4, 22)
        Me.TabErrors.Name = "TabErrors"
        Me.TabErrors.Padding = New System.Windows.Forms.Padding(3)
        Me.TabErrors.Size = New System.Drawing.Size(700, 59)
        Me.TabErrors.TabIndex = 2
        Me.TabErrors.Text = "Errors"
        Me.TabErrors.UseVisualStyleBackColor = True
        '
        'OutputWindowErrors
        '
        Me.OutputWindowErrors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutputWindowErrors.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputWindowErrors.ForeColor = System.Drawing.Color.Red
        Me.OutputWindowErrors.Location = New System.Drawing.Point(3, 3)
        Me.OutputWindowErrors.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.OutputWindowErrors.Name = "OutputWindowErrors"
        Me.OutputWindowErrors.OutputType = ValneRio.mileLio.OutputWindow.LoggingType.Errors
        Me.OutputWindowErrors.Size = New System.Drawing.Size(694, 53)
        Me.OutputWindowErrors.TabIndex = 1
        '
        'Ribbon1
        '
        Me.Ribbon1.ControlBoxMenu.BottomCommands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.DropDownCommandExit, Me.DropDownCommandServerConnection, Me.DropDownCommand9})
        Me.Ribbon1.ControlBoxMenu.LeftCommands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.DropDownCommandNew, Me.DropDownCommandOpen, Me.DropDownCommandSave, Me.SeparatorCommand2, Me.DropDownCommandClose})
        Me.Ribbon1.ControlBoxMenu.SuperTipSettings.ImageListProvider = Me.Ribbon1.ControlBoxMenu
        Me.Ribbon1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.Name = "Ribbon1"
        Me.Ribbon1.Office2007ColorScheme = Janus.Windows.Ribbon.Office2007ColorScheme.Silver
        Me.Ribbon1.Size = New System.Drawing.Size(720, 155)
        Me.Ribbon1.SuperTipComponent.AutoPopDelay = 2000
        Me.Ribbon1.SuperTipComponent.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ribbon1.SuperTipComponent.ImageList = Nothing
        Me.Ribbon1.TabIndex = 11
        Me.Ribbon1.Tabs.AddRange(New Janus.Windows.Ribbon.RibbonTab() {Me.RibbonTab1, Me.RibbonTab4})
        '
        'DropDownCommandExit
        '
        Me.DropDownCommandExit.Icon = CType(resources.GetObject("DropDownCommandExit.Icon"), System.Drawing.Icon)
        Me.DropDownCommandExit.Key = "DropDownCommand5"
        Me.DropDownCommandExit.Name = "DropDownCommandExit"
        Me.DropDownCommandExit.SuperTipSettings.ImageListProvider = Me.DropDownCommandExit
        Me.DropDownCommandExit.Text = "Exit"
        '
        'DropDownCommandServerConnection
        '
        Me.DropDownCommandServerConnection.Icon = CType(resources.GetObject("DropDownCommandServerConnection.Icon"), System.Drawing.Icon)
        Me.DropDownCommandServerConnection.Key = "DropDownCommand6"
        Me.DropDownCommandServerConnection.Name = "DropDownCommandServerConnection"
        Me.DropDownCommandServerConnection.SuperTipSettings.ImageListProvider = Me.DropDownCommandServerConnection
        Me.DropDownCommandServerConnection.Text = "Server connection"
        '
        'DropDownCommand9
        '
        Me.DropDownCommand9.Key = "DropDownCommand9"
        Me.DropDownCommand9.Name = "DropDownCommand9"
        Me.DropDownCommand9.SuperTipSettings.ImageListProvider = Me.DropDownCommand9
        Me.DropDownCommand9.Text = "   "
        Me.DropDownCommand9.Visible = False
        '
        'DropDownCommandNew
        '
        Me.DropDownCommandNew.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.DropDownCommandNewPlayer, Me.DropDownCommandNewGroup, Me.DropDownCommandNewPlaylist, Me.DropDownCommandNewAssignment})
        Me.DropDownCommandNew.Enabled = False
        Me.DropDownCommandNew.Image = CType(resources.GetObject("DropDownCommandNew.Image"), System.Drawing.Image)
        Me.DropDownCommandNew.Key = "DropDownCommand1"
        Me.DropDownCommandNew.KeyTip = "N"
        Me.DropDownCommandNew.Name = "DropDownCommandNew"
        Me.DropDownCommandNew.SuperTipSettings.ImageListProvider = Me.DropDownCommandNew
        Me.DropDownCommandNew.Text = "&New"
        '
        'DropDownCommandNewPlayer
        '
        Me.DropDownCommandNewPlayer.Icon = CType(resources.GetObject("DropDownCommandNewPlayer.Icon"), System.Drawing.Icon)
        Me.DropDownCommandNewPlayer.Key = "DropDownCommand5"
        Me.DropDownCommandNewPlayer.Name = "DropDownCommand5"
        Me.DropDownCommandNewPlayer.SizeStyle = Janus.Windows.Ribbon.CommandSizeStyle.Small
        Me.DropDownCommandNewPlayer.SuperTipSettings.ImageListProvider = Me.DropDownCommandNewPlayer
        Me.DropDownCommandNewPlayer.Text = "Player"
        '
        'DropDownCommandNewGroup
        '
        Me.DropDownCommandNewGroup.Icon = CType(resources.GetObject("DropDownCommandNewGroup.Icon"), System.Drawing.Icon)
        Me.DropDownCommandNewGroup.Key = "DropDownCommand6"
        Me.DropDownCommandNewGroup.Name = "DropDownCommand6"
        Me.DropDownCommandNewGroup.SizeStyle = Janus.Windows.Ribbon.CommandSizeStyle.Small
        Me.DropDownCommandNewGroup.SuperTipSettings.ImageListProvider = Me.DropDownCommandNewGroup
        Me.DropDownCommandNewGroup.Text = "Group"
        '
        'DropDownCommandNewPlaylist
        '
        Me.DropDownCommandNewPlaylist.Icon = CType(resources.GetObject("DropDownCommandNewPlaylist.Icon"), System.Drawing.Icon)
        Me.DropDownCommandNewPlaylist.Key = "DropDownCommand7"
        Me.DropDownCommandNewPlaylist.Name = "DropDownCommand7"
        Me.DropDownCommandNewPlaylist.SizeStyle = Janus.Windows.Ribbon.CommandSizeStyle.Small
        Me.DropDownCommandNewPlaylist.SuperTipSettings.ImageListProvider = Me.DropDownCommandNewPlaylist
        Me.DropDownCommandNewPlaylist.Text = "Playlist"
        '
        'DropDownCommandNewAssignment
        '
        Me.DropDownCommandNewAssignment.Icon = CType(resources.GetObject("DropDownCommandNewAssignment.Icon"), System.Drawing.Icon)
        Me.DropDownCommandNewAssignment.Key = "DropDownCommand8"
        Me.DropDownCommandNewAssignment.Name = "DropDownCommand8"
        Me.DropDownCommandNewAssignment.SizeStyle = Janus.Windows.Ribbon.CommandSizeStyle.Small
        Me.DropDownCommandNewAssignment.SuperTipSettings.ImageListProvider = Me.DropDownCommandNewAssignment
        Me.DropDownCommandNewAssignment.Text = "Assignment"
        '
        'DropDownCommandOpen
        '
        Me.DropDownCommandOpen.Enabled = False
        Me.DropDownCommandOpen.Image = CType(resources.GetObject("DropDownCommandOpen.Image"), System.Drawing.Image)
        Me.DropDownCommandOpen.Key = "DropDownCommand2"
        Me.DropDownCommandOpen.KeyTip = "O"
        Me.DropDownCommandOpen.Name = "DropDownCommandOpen"
        Me.DropDownCommandOpen.SuperTipSettings.ImageListProvider = Me.DropDownCommandOpen
        Me.DropDownCommandOpen.Text = "&Open"
        '
        'DropDownCommandSave
        '
        Me.DropDownCommandSave.Enabled = False
        Me.DropDownCommandSave.Image = CType(resources.GetObject("DropDownCommandSave.Image"), System.Drawing.Image)
        Me.DropDownCommandSave.Key = "DropDownCommand3"
        Me.DropDownCommandSave.KeyTip = "S"
        Me.DropDownCommandSave.Name = "DropDownCommandSave"
        Me.DropDownCommandSave.SuperTipSettings.ImageListProvider = Me.DropDownCommandSave
        Me.DropDownCommandSave.Text = "&Save"
        '
        'SeparatorCommand2
        '
        Me.SeparatorCommand2.Key = "SeparatorCommand2"
        Me.SeparatorCommand2.Name = "SeparatorCommand2"
        '
        'DropDownCommandClose
        '
        Me.DropDownCommandClose.Enabled = False
        Me.DropDownCommandClose.Image = CType(resources.GetObject("DropDownCommandClose.Image"), System.Drawing.Image)
        Me.DropDownCommandClose.Key = "DropDownCommand4"
        Me.DropDownCommandClose.KeyTip = "C"
        Me.DropDownCommandClose.Name = "DropDownCommandClose"
        Me.DropDownCommandClose.SuperTipSettings.ImageListProvider = Me.DropDownCommandClose
        Me.DropDownCommandClose.Text = "&Close"
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Groups.AddRange(New Janus.Windows.Ribbon.RibbonGroup() {Me.RibbonGroup1, Me.RibbonGroup6, Me.RibbonGroup10, Me.RibbonGroup7, Me.RibbonGroup3, Me.RibbonGroup5})
        Me.RibbonTab1.Key = "RibbonTab1"
        Me.RibbonTab1.Name = "RibbonTab1"
        Me.RibbonTab1.Text = "Home"
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandFileConnect, Me.ButtonCommandFileDisconnect})
        Me.RibbonGroup1.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup1
        Me.RibbonGroup1.Key = "RibbonGroup1"
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.SuperTipSettings.ImageListProvider = Me.RibbonGroup1
        Me.RibbonGroup1.Text = "Server connection"
        '
        'ButtonCommandFileConnect
        '
        Me.ButtonCommandFileConnect.Enabled = False
        Me.ButtonCommandFileConnect.Icon = CType(resources.GetObject("ButtonCommandFileConnect.Icon"), System.Drawing.Icon)
        Me.ButtonCommandFileConnect.Key = "ButtonCommand1"
        Me.ButtonCommandFileConnect.Name = "ButtonCommandFileConnect"
        Me.ButtonCommandFileConnect.SuperTipSettings.ImageListProvider = Me.ButtonCommandFileConnect
        Me.ButtonCommandFileConnect.Text = "Connect"
        '
        'ButtonCommandFileDisconnect
        '
        Me.ButtonCommandFileDisconnect.Enabled = False
        Me.ButtonCommandFileDisconnect.Icon = CType(resources.GetObject("ButtonCommandFileDisconnect.Icon"), System.Drawing.Icon)
        Me.ButtonCommandFileDisconnect.Key = "ButtonCommand3"
        Me.ButtonCommandFileDisconnect.Name = "ButtonCommandFileDisconnect"
        Me.ButtonCommandFileDisconnect.SuperTipSettings.ImageListProvider = Me.ButtonCommandFileDisconnect
        Me.ButtonCommandFileDisconnect.Text = "Disconnect"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandServerOptions, Me.ButtonCommandTelevisionOptions, Me.ButtonCommandLicenses})
        Me.RibbonGroup6.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup6
        Me.RibbonGroup6.Key = "RibbonGroup6"
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.SuperTipSettings.ImageListProvider = Me.RibbonGroup6
        Me.RibbonGroup6.Text = "Settings"
        '
        'ButtonCommandServerOptions
        '
        Me.ButtonCommandServerOptions.Enabled = False
        Me.ButtonCommandServerOptions.Icon = CType(resources.GetObject("ButtonCommandServerOptions.Icon"), System.Drawing.Icon)
        Me.ButtonCommandServerOptions.Key = "ButtonCommand2"
        Me.ButtonCommandServerOptions.Name = "ButtonCommandServerOptions"
        Me.ButtonCommandServerOptions.SuperTipSettings.ImageListProvider = Me.ButtonCommandServerOptions
        Me.ButtonCommandServerOptions.Text = "Server"
        '
        'ButtonCommandTelevisionOptions
        '
        Me.ButtonCommandTelevisionOptions.Enabled = False
        Me.ButtonCommandTelevisionOptions.Icon = CType(resources.GetObject("ButtonCommandTelevisionOptions.Icon"), System.Drawing.Icon)
        Me.ButtonCommandTelevisionOptions.Key = "ButtonCommand5"
        Me.ButtonCommandTelevisionOptions.Name = "ButtonCommandTelevisionOptions"
        Me.ButtonCommandTelevisionOptions.SuperTipSettings.ImageListProvider = Me.ButtonCommandTelevisionOptions
        Me.ButtonCommandTelevisionOptions.Text = "Television"
        '
        'ButtonCommandLicenses
        '
        Me.ButtonCommandLicenses.Enabled = False
        Me.ButtonCommandLicenses.Icon = CType(resources.GetObject("ButtonCommandLicenses.Icon"), System.Drawing.Icon)
        Me.ButtonCommandLicenses.Key = "ButtonCommand6"
        Me.ButtonCommandLicenses.Name = "ButtonCommandLicenses"
        Me.ButtonCommandLicenses.SuperTipSettings.ImageListProvider = Me.ButtonCommandLicenses
        Me.ButtonCommandLicenses.Text = "Licenses"
        '
        'RibbonGroup10
        '
        Me.RibbonGroup10.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandUsage, Me.ButtonCommandMailAlerts})
        Me.RibbonGroup10.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup10
        Me.RibbonGroup10.Key = "RibbonGroup10"
        Me.RibbonGroup10.Name = "RibbonGroup10"
        Me.RibbonGroup10.SuperTipSettings.ImageListProvider = Me.RibbonGroup10
        Me.RibbonGroup10.Text = "Reporting"
        '
        'ButtonCommandUsage
        '
        Me.ButtonCommandUsage.Enabled = False
        Me.ButtonCommandUsage.Icon = CType(resources.GetObject("ButtonCommandUsage.Icon"), System.Drawing.Icon)
        Me.ButtonCommandUsage.Key = "ButtonCommand1"
        Me.ButtonCommandUsage.Name = "ButtonCommandUsage"
        Me.ButtonCommandUsage.SuperTipSettings.ImageListProvider = Me.ButtonCommandUsage
        Me.ButtonCommandUsage.Text = "Usage"
        '
        'ButtonCommandMailAlerts
        '
        Me.ButtonCommandMailAlerts.Enabled = False
        Me.ButtonCommandMailAlerts.Icon = CType(resources.GetObject("ButtonCommandMailAlerts.Icon"), System.Drawing.Icon)
        Me.ButtonCommandMailAlerts.Key = "ButtonCommandSendMails"
        Me.ButtonCommandMailAlerts.Name = "ButtonCommandMailAlerts"
        Me.ButtonCommandMailAlerts.SuperTipSettings.ImageListProvider = Me.ButtonCommandMailAlerts
        Me.ButtonCommandMailAlerts.Text = "Mail alerts"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandDistributeNewSoftware})
        Me.RibbonGroup7.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup7
        Me.RibbonGroup7.Key = "RibbonGroup7"
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.SuperTipSettings.ImageListProvider = Me.RibbonGroup7
        Me.RibbonGroup7.Text = "Software"
        '
        'ButtonCommandDistributeNewSoftware
        '
        Me.ButtonCommandDistributeNewSoftware.Enabled = False
        Me.ButtonCommandDistributeNewSoftware.Icon = CType(resources.GetObject("ButtonCommandDistributeNewSoftware.Icon"), System.Drawing.Icon)
        Me.ButtonCommandDistributeNewSoftware.Key = "ButtonCommand7"
        Me.ButtonCommandDistributeNewSoftware.Name = "ButtonCommandDistributeNewSoftware"
        Me.ButtonCommandDistributeNewSoftware.SuperTipSettings.ImageListProvider = Me.ButtonCommandDistributeNewSoftware
        Me.ButtonCommandDistributeNewSoftware.Text = "New version"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandWebsite, Me.ButtonCommandHelp, Me.ButtonCommandCheckForUpdates})
        Me.RibbonGroup3.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup3
        Me.RibbonGroup3.Key = "RibbonGroup3"
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.SuperTipSettings.ImageListProvider = Me.RibbonGroup3
        Me.RibbonGroup3.Text = "Help"
        '
        'ButtonCommandWebsite
        '
        Me.ButtonCommandWebsite.Icon = CType(resources.GetObject("ButtonCommandWebsite.Icon"), System.Drawing.Icon)
        Me.ButtonCommandWebsite.Key = "ButtonCommand8"
        Me.ButtonCommandWebsite.Name = "ButtonCommandWebsite"
        Me.ButtonCommandWebsite.SuperTipSettings.ImageListProvider = Me.ButtonCommandWebsite
        Me.ButtonCommandWebsite.Text = "Website"
        '
        'ButtonCommandHelp
        '
        Me.ButtonCommandHelp.Icon = CType(resources.GetObject("ButtonCommandHelp.Icon"), System.Drawing.Icon)
        Me.ButtonCommandHelp.Key = "ButtonCommand9"
        Me.ButtonCommandHelp.Name = "ButtonCommandHelp"
        Me.ButtonCommandHelp.SuperTipSettings.ImageListProvider = Me.ButtonCommandHelp
        Me.ButtonCommandHelp.Text = "Help"
        '
        'ButtonCommandCheckForUpdates
        '
        Me.ButtonCommandCheckForUpdates.Icon = CType(resources.GetObject("ButtonCommandCheckForUpdates.Icon"), System.Drawing.Icon)
        Me.ButtonCommandCheckForUpdates.Key = "ButtonCommand10"
        Me.ButtonCommandCheckForUpdates.Name = "ButtonCommandCheckForUpdates"
        Me.ButtonCommandCheckForUpdates.SuperTipSettings.ImageListProvider = Me.ButtonCommandCheckForUpdates
        Me.ButtonCommandCheckForUpdates.Text = "Check for update"
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandAbout})
        Me.RibbonGroup5.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup5
        Me.RibbonGroup5.Key = "RibbonGroup5"
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.SuperTipSettings.ImageListProvider = Me.RibbonGroup5
        Me.RibbonGroup5.Text = "About"
        '
        'ButtonCommandAbout
        '
        Me.ButtonCommandAbout.Icon = CType(resources.GetObject("ButtonCommandAbout.Icon"), System.Drawing.Icon)
        Me.ButtonCommandAbout.Key = "ButtonCommand11"
        Me.ButtonCommandAbout.Name = "ButtonCommandAbout"
        Me.ButtonCommandAbout.SuperTipSettings.ImageListProvider = Me.ButtonCommandAbout
        Me.ButtonCommandAbout.Text = "mileLio"
        '
        'RibbonTab4
        '
        Me.RibbonTab4.Groups.AddRange(New Janus.Windows.Ribbon.RibbonGroup() {Me.RibbonGroup9, Me.RibbonGroup4, Me.RibbonGroup2})
        Me.RibbonTab4.Key = "RibbonTab4"
        Me.RibbonTab4.Name = "RibbonTab4"
        Me.RibbonTab4.Text = "Actions"
        '
        'RibbonGroup9
        '
        Me.RibbonGroup9.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandNewPlayer, Me.ButtonCommandNewGroup, Me.ButtonCommandNewPlaylist, Me.ButtonCommandNewTicker, Me.ButtonCommandNewPlaylistAssignment, Me.ButtonCommandNewTelevisionAssignment, Me.ButtonCommandNewTickerAssignment})
        Me.RibbonGroup9.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup9
        Me.RibbonGroup9.Key = "RibbonGroup9"
        Me.RibbonGroup9.Name = "RibbonGroup9"
        Me.RibbonGroup9.SuperTipSettings.ImageListProvider = Me.RibbonGroup9
        Me.RibbonGroup9.Text = "New"
        '
        'ButtonCommandNewPlayer
        '
        Me.ButtonCommandNewPlayer.Enabled = False
        Me.ButtonCommandNewPlayer.Icon = CType(resources.GetObject("ButtonCommandNewPlayer.Icon"), System.Drawing.Icon)
        Me.ButtonCommandNewPlayer.Key = "ButtonCommand4"
        Me.ButtonCommandNewPlayer.Name = "ButtonCommandNewPlayer"
        Me.ButtonCommandNewPlayer.SuperTipSettings.ImageListProvider = Me.ButtonCommandNewPlayer
        Me.ButtonCommandNewPlayer.Text = "Player"
        '
        'ButtonCommandNewGroup
        '
        Me.ButtonCommandNewGroup.Enabled = False
        Me.ButtonCommandNewGroup.Icon = CType(resources.GetObject("ButtonCommandNewGroup.Icon"), System.Drawing.Icon)
        Me.ButtonCommandNewGroup.Key = "ButtonCommand3"
        Me.ButtonCommandNewGroup.Name = "ButtonCommandNewGroup"
        Me.ButtonCommandNewGroup.SuperTipSettings.ImageListProvider = Me.ButtonCommandNewGroup
        Me.ButtonCommandNewGroup.Text = "Group"
        '
        'ButtonCommandNewPlaylist
        '
        Me.ButtonCommandNewPlaylist.Enabled = False
        Me.ButtonCommandNewPlaylist.Icon = CType(resources.GetObject("ButtonCommandNewPlaylist.Icon"), System.Drawing.Icon)
        Me.ButtonCommandNewPlaylist.Key = "ButtonCommand5"
        Me.ButtonCommandNewPlaylist.Name = "ButtonCommandNewPlaylist"
        Me.ButtonCommandNewPlaylist.SuperTipSettings.ImageListProvider = Me.ButtonCommandNewPlaylist
        Me.ButtonCommandNewPlaylist.Text = "Playlist"
        '
        'ButtonCommandNewTicker
        '
        Me.ButtonCommandNewTicker.Enabled = False
        Me.ButtonCommandNewTicker.Icon = CType(resources.GetObject("ButtonCommandNewTicker.Icon"), System.Drawing.Icon)
        Me.ButtonCommandNewTicker.Key = "ButtonCommand1"
        Me.ButtonCommandNewTicker.Name = "ButtonCommandNewTicker"
        Me.ButtonCommandNewTicker.SuperTipSettings.ImageListProvider = Me.ButtonCommandNewTicker
        Me.ButtonCommandNewTicker.Text = "Ticker"
        '
        'ButtonCommandNewPlaylistAssignment
        '
        Me.ButtonCommandNewPlaylistAssignment.Enabled = False
        Me.ButtonCommandNewPlaylistAssignment.Icon = CType(resources.GetObject("ButtonCommandNewPlaylistAssignment.Icon"), System.Drawing.Icon)
        Me.ButtonCommandNewPlaylistAssignment.Key = "ButtonCommand1"
        Me.ButtonCommandNewPlaylistAssignment.Name = "ButtonCommandNewPlaylistAssignment"
        Me.ButtonCommandNewPlaylistAssignment.SuperTipSettings.ImageListProvider = Me.ButtonCommandNewPlaylistAssignment
        Me.ButtonCommandNewPlaylistAssignment.Text = "Playlist assignment"
        '
        'ButtonCommandNewTelevisionAssignment
        '
        Me.ButtonCommandNewTelevisionAssignment.Enabled = False
        Me.ButtonCommandNewTelevisionAssignment.Icon = CType(resources.GetObject("ButtonCommandNewTelevisionAssignment.Icon"), System.Drawing.Icon)
        Me.ButtonCommandNewTelevisionAssignment.Key = "ButtonCommand1"
        Me.ButtonCommandNewTelevisionAssignment.Name = "ButtonCommandNewTelevisionAssignment"
        Me.ButtonCommandNewTelevisionAssignment.SuperTipSettings.ImageListProvider = Me.ButtonCommandNewTelevisionAssignment
        Me.ButtonCommandNewTelevisionAssignment.Text = "Television assignment"
        '
        'ButtonCommandNewTickerAssignment
        '
        Me.ButtonCommandNewTickerAssignment.Enabled = False
        Me.ButtonCommandNewTickerAssignment.Icon = CType(resources.GetObject("ButtonCommandNewTickerAssignment.Icon"), System.Drawing.Icon)
        Me.ButtonCommandNewTickerAssignment.Key = "ButtonCommand1"
        Me.ButtonCommandNewTickerAssignment.Name = "ButtonCommandNewTickerAssignment"
        Me.ButtonCommandNewTickerAssignment.SuperTipSettings.ImageListProvider = Me.ButtonCommandNewTickerAssignment
        Me.ButtonCommandNewTickerAssignment.Text = "Ticker assignment"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.DropDownCommandOpenPlayers, Me.DropDownCommandOpenGroups, Me.DropDownCommandOpenPlaylists})
        Me.RibbonGroup4.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup4
        Me.RibbonGroup4.Key = "RibbonGroup4"
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.SuperTipSettings.ImageListProvider = Me.RibbonGroup4
        Me.RibbonGroup4.Text = "Open"
        '
        'DropDownCommandOpenPlayers
        '
        Me.DropDownCommandOpenPlayers.Enabled = False
        Me.DropDownCommandOpenPlayers.Icon = CType(resources.GetObject("DropDownCommandOpenPlayers.Icon"), System.Drawing.Icon)
        Me.DropDownCommandOpenPlayers.Key = "DropDownCommand2"
        Me.DropDownCommandOpenPlayers.Name = "DropDownCommandOpenPlayers"
        Me.DropDownCommandOpenPlayers.SuperTipSettings.ImageListProvider = Me.DropDownCommandOpenPlayers
        Me.DropDownCommandOpenPlayers.Text = "Players"
        '
        'DropDownCommandOpenGroups
        '
        Me.DropDownCommandOpenGroups.Enabled = False
        Me.DropDownCommandOpenGroups.Icon = CType(resources.GetObject("DropDownCommandOpenGroups.Icon"), System.Drawing.Icon)
        Me.DropDownCommandOpenGroups.Key = "DropDownCommand1"
        Me.DropDownCommandOpenGroups.Name = "DropDownCommandOpenGroups"
        Me.DropDownCommandOpenGroups.SuperTipSettings.ImageListProvider = Me.DropDownCommandOpenGroups
        Me.DropDownCommandOpenGroups.Text = "Groups"
        '
        'DropDownCommandOpenPlaylists
        '
        Me.DropDownCommandOpenPlaylists.Enabled = False
        Me.DropDownCommandOpenPlaylists.Icon = CType(resources.GetObject("DropDownCommandOpenPlaylists.Icon"), System.Drawing.Icon)
        Me.DropDownCommandOpenPlaylists.Key = "DropDownCommand3"
        Me.DropDownCommandOpenPlaylists.Name = "DropDownCommandOpenPlaylists"
        Me.DropDownCommandOpenPlaylists.SuperTipSettings.ImageListProvider = Me.DropDownCommandOpenPlaylists
        Me.DropDownCommandOpenPlaylists.Text = "Playlists"
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Commands.AddRange(New Janus.Windows.Ribbon.CommandBase() {Me.ButtonCommandViewPlayers, Me.ButtonCommandViewPlaylists, Me.ButtonCommandViewTickers})
        Me.RibbonGroup2.DialogButtonSuperTipSettings.ImageListProvider = Me.RibbonGroup2
        Me.RibbonGroup2.Key = "RibbonGroup2"
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.SuperTipSettings.ImageListProvider = Me.RibbonGroup2
        Me.RibbonGroup2.Text = "View"
        '
        'ButtonCommandViewPlayers
        '
        Me.ButtonCommandViewPlayers.Enabled = False
        Me.ButtonCommandViewPlayers.Icon = CType(resources.GetObject("ButtonCommandViewPlayers.Icon"), System.Drawing.Icon)
        Me.ButtonCommandViewPlayers.Key = "ButtonCommand1"
        Me.ButtonCommandViewPlayers.Name = "ButtonCommandViewPlayers"
        Me.ButtonCommandViewPlayers.SuperTipSettings.ImageListProvider = Me.ButtonCommandViewPlayers
        Me.ButtonCommandViewPlayers.Text = "Players"
        '
        'ButtonCommandViewPlaylists
        '
        Me.ButtonCommandViewPlaylists.Enabled = False
        Me.ButtonCommandViewPlaylists.Icon = CType(resources.GetObject("ButtonCommandViewPlaylists.Icon"), System.Drawing.Icon)
        Me.ButtonCommandViewPlaylists.Key = "ButtonCommand2"
        Me.ButtonCommandViewPlaylists.Name = "ButtonCommandViewPlaylists"
        Me.ButtonCommandViewPlaylists.SuperTipSettings.ImageListProvider = Me.ButtonCommandViewPlaylists
        Me.ButtonCommandViewPlaylists.Text = "Playlists"
        '
        'ButtonCommandViewTickers
        '
        Me.ButtonCommandViewTickers.Enabled = False
        Me.ButtonCommandViewTickers.Icon = CType(resources.GetObject("ButtonCommandViewTickers.Icon"), System.Drawing.Icon)
        Me.ButtonCommandViewTickers.Key = "ButtonCommand2"
        Me.ButtonCommandViewTickers.Name = "ButtonCommandViewTickers"
        Me.ButtonCommandViewTickers.SuperTipSettings.ImageListProvider = Me.ButtonCommandViewTickers
        Me.ButtonCommandViewTickers.Text = "Tickers"
        '
        'ButtonCommand2
        '
        Me.ButtonCommand2.Enabled = False
        Me.ButtonCommand2.Icon = CType(resources.GetObject("ButtonCommand2.Icon"), System.Drawing.Icon)
        Me.ButtonCommand2.Key = "ButtonCommand2"
        Me.ButtonCommand2.Name = "ButtonCommandViewTickers"
        Me.ButtonCommand2.SuperTipSettings.ImageListProvider = Me.ButtonCommand2
        Me.ButtonCommand2.Text = "Tickers"
        '
        'ButtonCommand3
        '
        Me.ButtonCommand3.Enabled = False
        Me.ButtonCommand3.Icon = CType(resources.GetObject("ButtonCommand3.Icon"), System.Drawing.Icon)
        Me.ButtonCommand3.Key = "ButtonCommand2"
        Me.ButtonCommand3.Name = "ButtonCommandViewTickers"
        Me.ButtonCommand3.SuperTipSettings.ImageListProvider = Me.ButtonCommand3
        Me.ButtonCommand3.Text = "Tickers"
        '
        'ButtonCommand5
        '
        Me.ButtonCommand5.Enabled = False
        Me.ButtonCommand5.Icon = CType(resources.GetObject("ButtonCommand5.Icon"), System.Drawing.Icon)
        Me.ButtonCommand5.Key = "ButtonCommand2"
        Me.ButtonCommand5.Name = "ButtonCommandViewTickers"
        Me.ButtonCommand5.SuperTipSettings.ImageListProvider = Me.ButtonCommand5
        Me.ButtonCommand5.Text = "Tickers"
        '
        'ButtonCommand6
        '
        Me.ButtonCommand6.Enabled = False
        Me.ButtonCommand6.Icon = CType(resources.GetObject("ButtonCommand6.Icon"), System.Drawing.Icon)
        Me.ButtonCommand6.Key = "ButtonCommand2"
        Me.ButtonCommand6.Name = "ButtonCommandViewTickers"
        Me.ButtonCommand6.SuperTipSettings.ImageListProvider = Me.ButtonCommand6
        Me.ButtonCommand6.Text = "Tickers"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(720, 592)
        Me.Controls.Add(Me.Ribbon1)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(399, 299)
        Me.Name = "frmMain"
        Me.Text = "mileLio Scheduler"
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ContextMenuPlayers.ResumeLayout(False)
        Me.ContextMenuPlaylists.ResumeLayout(False)
        Me.ContextMenuStripFlowPanel.ResumeLayout(False)
        Me.ContextMenuStripMain.ResumeLayout(False)
        Me.ContextMenuStripOutputTabs.ResumeLayout(False)
        Me.PanelMain.ResumeLayout(False)
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel2.ResumeLayout(False)
        Me.SplitContainerMain.ResumeLayout(False)
        Me.SplitContainerTop.Panel1.ResumeLayout(False)
        Me.SplitContainerTop.Panel2.ResumeLayout(False)
        Me.SplitContainerTop.ResumeLayout(False)
        Me.TabControlExplorer.ResumeLayout(False)
        Me.TabPlayers.ResumeLayout(False)
        Me.TabPlaylists.ResumeLayout(False)
        Me.TabTickers.ResumeLayout(False)
        Me.ContextMenuTickers.ResumeLayout(False)
        Me.SplitContainerMiddleRight.Panel1.ResumeLayout(False)
        Me.SplitContainerMiddleRight.Panel2.ResumeLayout(False)
        Me.SplitContainerMiddleRight.ResumeLayout(False)
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageStart.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.FlowLayoutPanel2.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.TabControlOutputs.ResumeLayout(False)
        Me.TabSchedulerOutput.ResumeLayout(False)
        Me.TabServerOutput.ResumeLayout(False)
        Me.TabErrors.ResumeLayout(False)
        CType(Me.Ribbon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
