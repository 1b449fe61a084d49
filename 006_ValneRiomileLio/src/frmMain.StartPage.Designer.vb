Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents RibbonGroup9 As Janus.Windows.Ribbon.RibbonGroup
    Friend WithEvents ButtonCommandNewGroup As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommandNewPlayer As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommandNewPlaylist As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents DropDownCommandNewPlayer As Janus.Windows.Ribbon.DropDownCommand
    Friend WithEvents DropDownCommand9 As Janus.Windows.Ribbon.DropDownCommand
    Friend WithEvents DropDownCommandNewGroup As Janus.Windows.Ribbon.DropDownCommand
    Friend WithEvents DropDownCommandNewPlaylist As Janus.Windows.Ribbon.DropDownCommand
    Friend WithEvents DropDownCommandNewAssignment As Janus.Windows.Ribbon.DropDownCommand
    Friend WithEvents ButtonCommandNewPlaylistAssignment As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ImageListIcons As System.Windows.Forms.ImageList
    Friend WithEvents TabTickers As System.Windows.Forms.TabPage
    Friend WithEvents tvTickers As System.Windows.Forms.TreeView
    Friend WithEvents ContextMenuTickers As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripTickersNewticker As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTickersOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripTickersDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkLabelAssignVideoSignal As System.Windows.Forms.LinkLabel
    Friend WithEvents TabPageStart As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FlowLayoutPanel2 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents LinkLabelAddANewPlayer As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelCreateAPlaylist As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelAddAssignment As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelAddNewTicker As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelAssignTicker As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ButtonCommandNewTelevisionAssignment As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommandNewTickerAssignment As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommandViewTickers As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ToolStripMenuItemPlayersStartViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPlayersStopViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TabControlOutputs As System.Windows.Forms.TabControl
    Friend WithEvents TabSchedulerOutput As System.Windows.Forms.TabPage
    Friend WithEvents OutputWindowApplication As ValneRio.mileLio.OutputWindow
    Friend WithEvents TabServerOutput As System.Windows.Forms.TabPage
    Friend WithEvents OutputServerApplication As ValneRio.mileLio.OutputWindow
    Friend WithEvents TabErrors As System.Windows.Forms.TabPage
    Friend WithEvents OutputWindowErrors As ValneRio.mileLio.OutputWindow
    Friend WithEvents ButtonCommandNewTicker As Janus.Windows.Ribbon.ButtonCommand
End Class
