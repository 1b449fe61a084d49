Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripPlayersNewGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuPlayers As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripPlayersOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripPlayersDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tssServerInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tssServer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripPlayerNewPlayer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuStripMainSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripMainClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuPlaylists As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripPlaylistsNewPlaylist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripPlaylistsOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripPlaylistsDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tmrUpdateThumbnails As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItemPlayersSpecialActions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPlayersShutdown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPlayersReboot As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPlayersLogging As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripOutputTabs As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripOutputTabsClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPlayersRestartSoftware As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripFlowPanel As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStripMainCloseAllBut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSynchronizeFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemAssignments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents SplitContainerMain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainerTop As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControlExplorer As System.Windows.Forms.TabControl
    Friend WithEvents TabPlayers As System.Windows.Forms.TabPage
    Friend WithEvents tvPlayers As System.Windows.Forms.TreeView
    Friend WithEvents TabPlaylists As System.Windows.Forms.TabPage
    Friend WithEvents tvPlaylists As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainerMiddleRight As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControlMain As System.Windows.Forms.TabControl
End Class
