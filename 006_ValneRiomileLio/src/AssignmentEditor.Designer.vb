<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssignmentEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssignmentEditor))
        Dim TimeLine_DesignTimeLayout As Janus.Windows.TimeLine.TimeLineLayout = New Janus.Windows.TimeLine.TimeLineLayout
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.TimeLine = New Janus.Windows.TimeLine.TimeLine
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddVideoPlaylistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddAudioPlaylistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddTickerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddVideoSignalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddMMSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripSplitButton
        Me.NewVideoPlaylistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewAudioPlaylistToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewTickerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewTelevisionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewMMSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.DeleteToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSplitButtonInterval = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripSplitButtonIntervalMonth = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalWeek = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalDay = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalHour = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalMinute = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripSplitButtonIntervalSize50 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize75 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize100 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize125 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize150 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize175 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize200 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize250 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSplitButtonIntervalSize500 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButtonVideoIncluded = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonAudioIncluded = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonTickersIncluded = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonMMSIncluded = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButtonVideoSignalIncluded = New System.Windows.Forms.ToolStripButton
        Me.TimerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.btnDeleteAll = New System.Windows.Forms.Button
        CType(Me.TimeLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnCancel.Location = New System.Drawing.Point(589, 497)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 27)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnOK.Location = New System.Drawing.Point(495, 497)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(87, 27)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'TimeLine
        '
        Me.TimeLine.AllowEdit = False
        Me.TimeLine.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TimeLine.BottomTier.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLine.ContextMenuStrip = Me.ContextMenuStrip1
        TimeLine_DesignTimeLayout.LayoutString = resources.GetString("TimeLine_DesignTimeLayout.LayoutString")
        Me.TimeLine.DesignTimeLayout = TimeLine_DesignTimeLayout
        Me.TimeLine.DropDownCalendar.Name = ""
        Me.TimeLine.FirstDate = New Date(2007, 9, 5, 0, 0, 0, 0)
        Me.TimeLine.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.TimeLine.ForceDropOnIntervals = False
        Me.TimeLine.GridLines = Janus.Windows.TimeLine.GridLines.Major
        Me.TimeLine.HighlightCurrentTime = True
        Me.TimeLine.ItemsBarFormatStyle.BackColor = System.Drawing.Color.LimeGreen
        Me.TimeLine.Location = New System.Drawing.Point(14, 43)
        Me.TimeLine.MiddleTier.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLine.MiddleTier.Interval = Janus.Windows.TimeLine.TimeLineInterval.Year
        Me.TimeLine.MultiSelect = False
        Me.TimeLine.Name = "TimeLine"
        Me.TimeLine.Size = New System.Drawing.Size(663, 448)
        Me.TimeLine.TabIndex = 1
        Me.TimeLine.Text = "TimeLine"
        Me.TimeLine.TimeFormat = Janus.Windows.TimeLine.TimeFormat.Hours12
        Me.TimeLine.ToolTipDelay = 30000
        Me.TimeLine.TooltipFont = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLine.TopTier.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TimeLine.TopTier.Interval = Janus.Windows.TimeLine.TimeLineInterval.Year
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddVideoPlaylistToolStripMenuItem, Me.AddAudioPlaylistToolStripMenuItem, Me.AddTickerToolStripMenuItem, Me.AddVideoSignalToolStripMenuItem, Me.AddMMSToolStripMenuItem, Me.OpenToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(185, 158)
        '
        'AddVideoPlaylistToolStripMenuItem
        '
        Me.AddVideoPlaylistToolStripMenuItem.Name = "AddVideoPlaylistToolStripMenuItem"
        Me.AddVideoPlaylistToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AddVideoPlaylistToolStripMenuItem.Text = "Add video playlist"
        '
        'AddAudioPlaylistToolStripMenuItem
        '
        Me.AddAudioPlaylistToolStripMenuItem.Name = "AddAudioPlaylistToolStripMenuItem"
        Me.AddAudioPlaylistToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AddAudioPlaylistToolStripMenuItem.Text = "Add audio playlist"
        '
        'AddTickerToolStripMenuItem
        '
        Me.AddTickerToolStripMenuItem.Name = "AddTickerToolStripMenuItem"
        Me.AddTickerToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AddTickerToolStripMenuItem.Text = "Add ticker"
        '
        'AddVideoSignalToolStripMenuItem
        '
        Me.AddVideoSignalToolStripMenuItem.Name = "AddVideoSignalToolStripMenuItem"
        Me.AddVideoSignalToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AddVideoSignalToolStripMenuItem.Text = "Add video signal"
        '
        'AddMMSToolStripMenuItem
        '
        Me.AddMMSToolStripMenuItem.Name = "AddMMSToolStripMenuItem"
        Me.AddMMSToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AddMMSToolStripMenuItem.Text = "Add streaming video"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.SaveToolStripButton, Me.DeleteToolStripButton, Me.ToolStripSeparator1, Me.ToolStripSplitButtonInterval, Me.ToolStripSplitButtonIntervalSize, Me.ToolStripSeparator2, Me.ToolStripButtonVideoIncluded, Me.ToolStripButtonAudioIncluded, Me.ToolStripButtonTickersIncluded, Me.ToolStripButtonMMSIncluded, Me.ToolStripButtonVideoSignalIncluded})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(691, 25)
        Me.ToolStrip1.TabIndex = 8
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolStripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewVideoPlaylistToolStripMenuItem, Me.NewAudioPlaylistToolStripMenuItem, Me.NewTickerToolStripMenuItem, Me.NewTelevisionToolStripMenuItem, Me.NewMMSToolStripMenuItem})
        Me.NewToolStripButton.Image = CType(resources.GetObject("NewToolStripButton.Image"), System.Drawing.Image)
        Me.NewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripButton.Name = "NewToolStripButton"
        Me.NewToolStripButton.Size = New System.Drawing.Size(32, 22)
        Me.NewToolStripButton.Text = "&New"
        '
        'NewVideoPlaylistToolStripMenuItem
        '
        Me.NewVideoPlaylistToolStripMenuItem.Name = "NewVideoPlaylistToolStripMenuItem"
        Me.NewVideoPlaylistToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.NewVideoPlaylistToolStripMenuItem.Text = "Video playlist"
        '
        'NewAudioPlaylistToolStripMenuItem
        '
        Me.NewAudioPlaylistToolStripMenuItem.Name = "NewAudioPlaylistToolStripMenuItem"
        Me.NewAudioPlaylistToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.NewAudioPlaylistToolStripMenuItem.Text = "Audio playlist"
        '
        'NewTickerToolStripMenuItem
        '
        Me.NewTickerToolStripMenuItem.Name = "NewTickerToolStripMenuItem"
        Me.NewTickerToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.NewTickerToolStripMenuItem.Text = "Ticker"
        '
        'NewTelevisionToolStripMenuItem
        '
        Me.NewTelevisionToolStripMenuItem.Name = "NewTelevisionToolStripMenuItem"
        Me.NewTelevisionToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.NewTelevisionToolStripMenuItem.Text = "Video signal"
        '
        'NewMMSToolStripMenuItem
        '
        Me.NewMMSToolStripMenuItem.Name = "NewMMSToolStripMenuItem"
        Me.NewMMSToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.NewMMSToolStripMenuItem.Text = "Streaming video"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Enabled = False
        Me.OpenToolStripButton.Image = CType(resources.GetObject("OpenToolStripButton.Image"), System.Drawing.Image)
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenToolStripButton.Text = "&Open"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.Enabled = False
        Me.SaveToolStripButton.Image = CType(resources.GetObject("SaveToolStripButton.Image"), System.Drawing.Image)
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveToolStripButton.Text = "&Save"
        '
        'DeleteToolStripButton
        '
        Me.DeleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.DeleteToolStripButton.Enabled = False
        Me.DeleteToolStripButton.Image = CType(resources.GetObject("DeleteToolStripButton.Image"), System.Drawing.Image)
        Me.DeleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteToolStripButton.Name = "DeleteToolStripButton"
        Me.DeleteToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.DeleteToolStripButton.Text = "C&ut"
        '
        'ToolStripSplitButtonInterval
        '
        Me.ToolStripSplitButtonInterval.AutoSize = False
        Me.ToolStripSplitButtonInterval.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButtonInterval.DoubleClickEnabled = True
        Me.ToolStripSplitButtonInterval.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonIntervalMonth, Me.ToolStripSplitButtonIntervalWeek, Me.ToolStripSplitButtonIntervalDay, Me.ToolStripSplitButtonIntervalHour, Me.ToolStripSplitButtonIntervalMinute})
        Me.ToolStripSplitButtonInterval.Image = CType(resources.GetObject("ToolStripSplitButtonInterval.Image"), System.Drawing.Image)
        Me.ToolStripSplitButtonInterval.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonInterval.Name = "ToolStripSplitButtonInterval"
        Me.ToolStripSplitButtonInterval.Size = New System.Drawing.Size(70, 22)
        Me.ToolStripSplitButtonInterval.Text = "Interval"
        Me.ToolStripSplitButtonInterval.ToolTipText = "Chart interval"
        '
        'ToolStripSplitButtonIntervalMonth
        '
        Me.ToolStripSplitButtonIntervalMonth.Name = "ToolStripSplitButtonIntervalMonth"
        Me.ToolStripSplitButtonIntervalMonth.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripSplitButtonIntervalMonth.Text = "Month"
        '
        'ToolStripSplitButtonIntervalWeek
        '
        Me.ToolStripSplitButtonIntervalWeek.Name = "ToolStripSplitButtonIntervalWeek"
        Me.ToolStripSplitButtonIntervalWeek.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripSplitButtonIntervalWeek.Text = "Week"
        '
        'ToolStripSplitButtonIntervalDay
        '
        Me.ToolStripSplitButtonIntervalDay.Name = "ToolStripSplitButtonIntervalDay"
        Me.ToolStripSplitButtonIntervalDay.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripSplitButtonIntervalDay.Text = "Day"
        '
        'ToolStripSplitButtonIntervalHour
        '
        Me.ToolStripSplitButtonIntervalHour.Name = "ToolStripSplitButtonIntervalHour"
        Me.ToolStripSplitButtonIntervalHour.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripSplitButtonIntervalHour.Text = "Hour"
        '
        'ToolStripSplitButtonIntervalMinute
        '
        Me.ToolStripSplitButtonIntervalMinute.Name = "ToolStripSplitButtonIntervalMinute"
        Me.ToolStripSplitButtonIntervalMinute.Size = New System.Drawing.Size(112, 22)
        Me.ToolStripSplitButtonIntervalMinute.Text = "Minute"
        '
        'ToolStripSplitButtonIntervalSize
        '
        Me.ToolStripSplitButtonIntervalSize.AutoSize = False
        Me.ToolStripSplitButtonIntervalSize.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButtonIntervalSize.DoubleClickEnabled = True
        Me.ToolStripSplitButtonIntervalSize.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonIntervalSize50, Me.ToolStripSplitButtonIntervalSize75, Me.ToolStripSplitButtonIntervalSize100, Me.ToolStripSplitButtonIntervalSize125, Me.ToolStripSplitButtonIntervalSize150, Me.ToolStripSplitButtonIntervalSize175, Me.ToolStripSplitButtonIntervalSize200, Me.ToolStripSplitButtonIntervalSize250, Me.ToolStripSplitButtonIntervalSize500})
        Me.ToolStripSplitButtonIntervalSize.Image = CType(resources.GetObject("ToolStripSplitButtonIntervalSize.Image"), System.Drawing.Image)
        Me.ToolStripSplitButtonIntervalSize.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonIntervalSize.Name = "ToolStripSplitButtonIntervalSize"
        Me.ToolStripSplitButtonIntervalSize.Size = New System.Drawing.Size(42, 22)
        Me.ToolStripSplitButtonIntervalSize.Text = "Size"
        Me.ToolStripSplitButtonIntervalSize.ToolTipText = "Scale width"
        '
        'ToolStripSplitButtonIntervalSize50
        '
        Me.ToolStripSplitButtonIntervalSize50.Name = "ToolStripSplitButtonIntervalSize50"
        Me.ToolStripSplitButtonIntervalSize50.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize50.Text = "50"
        '
        'ToolStripSplitButtonIntervalSize75
        '
        Me.ToolStripSplitButtonIntervalSize75.Name = "ToolStripSplitButtonIntervalSize75"
        Me.ToolStripSplitButtonIntervalSize75.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize75.Text = "75"
        '
        'ToolStripSplitButtonIntervalSize100
        '
        Me.ToolStripSplitButtonIntervalSize100.Name = "ToolStripSplitButtonIntervalSize100"
        Me.ToolStripSplitButtonIntervalSize100.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize100.Text = "100"
        '
        'ToolStripSplitButtonIntervalSize125
        '
        Me.ToolStripSplitButtonIntervalSize125.Name = "ToolStripSplitButtonIntervalSize125"
        Me.ToolStripSplitButtonIntervalSize125.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize125.Text = "125"
        '
        'ToolStripSplitButtonIntervalSize150
        '
        Me.ToolStripSplitButtonIntervalSize150.Name = "ToolStripSplitButtonIntervalSize150"
        Me.ToolStripSplitButtonIntervalSize150.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize150.Text = "150"
        '
        'ToolStripSplitButtonIntervalSize175
        '
        Me.ToolStripSplitButtonIntervalSize175.Name = "ToolStripSplitButtonIntervalSize175"
        Me.ToolStripSplitButtonIntervalSize175.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize175.Text = "175"
        '
        'ToolStripSplitButtonIntervalSize200
        '
        Me.ToolStripSplitButtonIntervalSize200.Name = "ToolStripSplitButtonIntervalSize200"
        Me.ToolStripSplitButtonIntervalSize200.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize200.Text = "200"
        '
        'ToolStripSplitButtonIntervalSize250
        '
        Me.ToolStripSplitButtonIntervalSize250.Name = "ToolStripSplitButtonIntervalSize250"
        Me.ToolStripSplitButtonIntervalSize250.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize250.Text = "250"
        '
        'ToolStripSplitButtonIntervalSize500
        '
        Me.ToolStripSplitButtonIntervalSize500.Name = "ToolStripSplitButtonIntervalSize500"
        Me.ToolStripSplitButtonIntervalSize500.Size = New System.Drawing.Size(92, 22)
        Me.ToolStripSplitButtonIntervalSize500.Text = "500"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonVideoIncluded
        '
        Me.ToolStripButtonVideoIncluded.Checked = True
        Me.ToolStripButtonVideoIncluded.CheckOnClick = True
        Me.ToolStripButtonVideoIncluded.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonVideoIncluded.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonVideoIncluded.Image = CType(resources.GetObject("ToolStripButtonVideoIncluded.Image"), System.Drawing.Image)
        Me.ToolStripButtonVideoIncluded.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonVideoIncluded.Name = "ToolStripButtonVideoIncluded"
        Me.ToolStripButtonVideoIncluded.Size = New System.Drawing.Size(41, 22)
        Me.ToolStripButtonVideoIncluded.Text = "Video"
        '
        'ToolStripButtonAudioIncluded
        '
        Me.ToolStripButtonAudioIncluded.Checked = True
        Me.ToolStripButtonAudioIncluded.CheckOnClick = True
        Me.ToolStripButtonAudioIncluded.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonAudioIncluded.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonAudioIncluded.Image = CType(resources.GetObject("ToolStripButtonAudioIncluded.Image"), System.Drawing.Image)
        Me.ToolStripButtonAudioIncluded.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAudioIncluded.Name = "ToolStripButtonAudioIncluded"
        Me.ToolStripButtonAudioIncluded.Size = New System.Drawing.Size(43, 22)
        Me.ToolStripButtonAudioIncluded.Text = "Audio"
        '
        'ToolStripButtonTickersIncluded
        '
        Me.ToolStripButtonTickersIncluded.Checked = True
        Me.ToolStripButtonTickersIncluded.CheckOnClick = True
        Me.ToolStripButtonTickersIncluded.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonTickersIncluded.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonTickersIncluded.Image = CType(resources.GetObject("ToolStripButtonTickersIncluded.Image"), System.Drawing.Image)
        Me.ToolStripButtonTickersIncluded.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonTickersIncluded.Name = "ToolStripButtonTickersIncluded"
        Me.ToolStripButtonTickersIncluded.Size = New System.Drawing.Size(48, 22)
        Me.ToolStripButtonTickersIncluded.Text = "Tickers"
        '
        'ToolStripButtonMMSIncluded
        '
        Me.ToolStripButtonMMSIncluded.Checked = True
        Me.ToolStripButtonMMSIncluded.CheckOnClick = True
        Me.ToolStripButtonMMSIncluded.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonMMSIncluded.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonMMSIncluded.Image = CType(resources.GetObject("ToolStripButtonMMSIncluded.Image"), System.Drawing.Image)
        Me.ToolStripButtonMMSIncluded.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMMSIncluded.Name = "ToolStripButtonMMSIncluded"
        Me.ToolStripButtonMMSIncluded.Size = New System.Drawing.Size(97, 22)
        Me.ToolStripButtonMMSIncluded.Text = "Streaming video"
        '
        'ToolStripButtonVideoSignalIncluded
        '
        Me.ToolStripButtonVideoSignalIncluded.Checked = True
        Me.ToolStripButtonVideoSignalIncluded.CheckOnClick = True
        Me.ToolStripButtonVideoSignalIncluded.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButtonVideoSignalIncluded.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonVideoSignalIncluded.Image = CType(resources.GetObject("ToolStripButtonVideoSignalIncluded.Image"), System.Drawing.Image)
        Me.ToolStripButtonVideoSignalIncluded.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonVideoSignalIncluded.Name = "ToolStripButtonVideoSignalIncluded"
        Me.ToolStripButtonVideoSignalIncluded.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripButtonVideoSignalIncluded.Text = "Video signal"
        '
        'TimerRefresh
        '
        '
        'btnDeleteAll
        '
        Me.btnDeleteAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAll.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.btnDeleteAll.Location = New System.Drawing.Point(14, 497)
        Me.btnDeleteAll.Name = "btnDeleteAll"
        Me.btnDeleteAll.Size = New System.Drawing.Size(87, 27)
        Me.btnDeleteAll.TabIndex = 2
        Me.btnDeleteAll.Text = "Delete all"
        Me.btnDeleteAll.UseVisualStyleBackColor = True
        '
        'AssignmentEditor
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(691, 538)
        Me.Controls.Add(Me.btnDeleteAll)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.TimeLine)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(464, 341)
        Me.Name = "AssignmentEditor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Playlists"
        CType(Me.TimeLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents TimeLine As Janus.Windows.TimeLine.TimeLine
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddVideoPlaylistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSplitButtonIntervalMonth As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalWeek As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalDay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalHour As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalMinute As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSplitButtonIntervalSize As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripSplitButtonIntervalSize50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize125 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize150 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize175 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize200 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize250 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonIntervalSize500 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSplitButtonInterval As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents NewToolStripButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents NewVideoPlaylistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewTelevisionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddVideoSignalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddTickerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerRefresh As System.Windows.Forms.Timer
    Friend WithEvents NewTickerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnDeleteAll As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonVideoIncluded As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonAudioIncluded As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonTickersIncluded As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonVideoSignalIncluded As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewAudioPlaylistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddAudioPlaylistToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMMSIncluded As System.Windows.Forms.ToolStripButton
    Friend WithEvents NewMMSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddMMSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
