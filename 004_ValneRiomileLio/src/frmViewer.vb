Imports System.Timers
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form

    Public Running As Boolean = False
    Private WithWPF As Boolean = False
    ''' <summary>
    ''' VB array bounds are inclusive, so this array and the four below each hold three slots,
    ''' indices 0 to 2, and all share that same index range.
    ''' </summary>
    Public _CurrentPlaylist(2) As clsLocalDatabase.Schedule
    ''' <summary>
    ''' The declaration creates three empty slots, not three Collection objects, so each element is
    ''' Nothing until a Collection is assigned to it.
    ''' </summary>
    Public CurrentPlaylistItems(2) As Collection
    Public CompletelyStopped As Boolean = False
    Private PlaylistItemIndex(2) As Double
    Private CurrentPlaylistItem(2) As clsLocalDatabase.PlaylistItemDetail
    Private NextPlaylistItem(2) As clsLocalDatabase.PlaylistItemDetail


#Region "Timers"

    ''' <summary>
    ''' Elapsed events from System.Timers.Timer arrive on thread-pool threads unless
    ''' SynchronizingObject is set, so handlers that touch controls must marshal to the UI thread.
    ''' </summary>
    Private WithEvents _tmrWatchDog As System.Timers.Timer
    ''' <summary>
    ''' Each timer field is Nothing until code assigns a timer to it, and because they are declared
    ''' WithEvents, any handler with a Handles clause for one is attached only at the moment a timer
    ''' is assigned.
    ''' </summary>
    Private WithEvents _tmrMoveMouse As System.Timers.Timer
    Private WithEvents _tmrScreenCapture As System.Timers.Timer
    Private WithEvents _tmrMonitorEnergy As System.Timers.Timer
    Private WithEvents _tmrScreenSaver As System.Timers.Timer
    Private WithEvents _tmrFlashWatch As System.Timers.Timer
    Private WithEvents _tmrImageSwitch As System.Timers.Timer
    Private WithEvents _tmrDataPointErrors As System.Timers.Timer
    Private WithEvents _tmrStop As System.Timers.Timer

    Public _pptv As frmTV
    Public _ppmms As frmMMS
    Private _tTickerThread As System.Threading.Thread
#End Region


    Public _ppTicker As clsTicker
    Private _MouseLocationSet As Boolean
    Private _MouseLocation As System.Drawing.Point

    Private _threadfrmUI As System.Threading.Thread
    Private _htVideoNameList As Hashtable
    Private _htAudioNameList As Hashtable

#Region "Supporting Objects"

    Public VideoLayer As clsPlayerLayer
    Public AudioLayer As clsPlayerLayer
    Public MMSLayer As clsPlayerLayer
    Public TelevisionLayer As clsPlayerLayer
    Public TickerLayer As clsPlayerLayer

    Public Stopping As Boolean = False

    Public RestartingPowerPointAfterError As Boolean = False

    Friend myPowerPoint As Microsoft.Office.Interop.PowerPoint.Application

    Public PowerPointManualOperation As Boolean

    ''' <summary>
    ''' This is created by the field initializer, which runs before the constructor body, so it
    ''' exists before InitializeComponent runs; any Handles clause for its events is active from the
    ''' start.
    ''' </summary>
    Public WithEvents PowerPointSpecific As New clsPowerPointSpecific

#End Region

    Public stopclosedoitrunnning As Boolean
    Public startpowerpointdoitrunnning As Boolean

    ''' <summary>
    ''' GetAsyncKeyState takes a virtual-key code and reports the key's state whether or not this
    ''' window has focus; a set sign bit in the result means the key is currently down.
    ''' </summary>
    Private Declare Function GetAsyncKeyState Lib "user32" (ByVal vKey As Integer) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    ''' <summary>
    ''' Field initializers such as the one for PowerPointSpecific run before this body;
    ''' InitializeComponent then builds the controls, so none of them exist until it returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Dispose still runs if disposing the component container
        ' throws.
        Try
            ' When disposing is False, the call comes from finalization, so the component
            ' container is left alone and only the base class cleans up.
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
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmViewer))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblCompanyName = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.wmvideo = New AxWMPLib.AxWindowsMediaPlayer
        Me.Flash = New AxShockwaveFlashObjects.AxShockwaveFlash
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.wmAudio = New AxWMPLib.AxWindowsMediaPlayer
        Me.PictureBoxLogo = New System.Windows.Forms.PictureBox
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.wmvideo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Flash, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.wmAudio, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(126, 26)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeyDisplayString = "ESC"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.ExitToolStripMenuItem.Text = "Stop"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ProgressBar1.Location = New System.Drawing.Point(303, 357)
        Me.ProgressBar1.Maximum = 10
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(182, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar1.TabIndex = 4
        Me.ProgressBar1.Value = 5
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCompanyName.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompanyName.ForeColor = System.Drawing.Color.White
        Me.lblCompanyName.Location = New System.Drawing.Point(6, 405)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(778, 27)
        Me.lblCompanyName.TabIndex = 3
        Me.lblCompanyName.Text = "©"
        Me.lblCompanyName.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.White
        Me.lblStatus.Location = New System.Drawing.Point(7, 530)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(778, 27)
        Me.lblStatus.TabIndex = 21
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'wmvideo
        '
        Me.wmvideo.Enabled = True
        Me.wmvideo.Location = New System.Drawing.Point(34, 372)
        Me.wmvideo.Name = "wmvideo"
        Me.wmvideo.OcxState = CType(resources.GetObject("wmvideo.OcxState"), System.Windows.Forms.AxHost.State)
        Me.wmvideo.Size = New System.Drawing.Size(242, 168)
        Me.wmvideo.TabIndex = 22
        Me.wmvideo.TabStop = False
        Me.wmvideo.Visible = False
        '
        'Flash
        '
        Me.Flash.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Flash.Enabled = True
        Me.Flash.Location = New System.Drawing.Point(560, 38)
        Me.Flash.Name = "Flash"
        Me.Flash.OcxState = CType(resources.GetObject("Flash.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Flash.Size = New System.Drawing.Size(240, 240)
        Me.Flash.TabIndex = 23
        Me.Flash.TabStop = False
        Me.Flash.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(52, 241)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 24
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(158, 241)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(100, 50)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 25
        Me.PictureBox2.TabStop = False
        '
        'wmAudio
        '
        Me.wmAudio.Enabled = True
        Me.wmAudio.Location = New System.Drawing.Point(43, 23)
        Me.wmAudio.Name = "wmAudio"
        Me.wmAudio.OcxState = CType(resources.GetObject("wmAudio.OcxState"), System.Windows.Forms.AxHost.State)
        Me.wmAudio.Size = New System.Drawing.Size(87, 75)
        Me.wmAudio.TabIndex = 26
        Me.wmAudio.TabStop = False
        Me.wmAudio.Visible = False
        '
        'PictureBoxLogo
        '
        Me.PictureBoxLogo.Location = New System.Drawing.Point(107, 279)
        Me.PictureBoxLogo.Name = "PictureBoxLogo"
        Me.PictureBoxLogo.Size = New System.Drawing.Size(100, 50)
        Me.PictureBoxLogo.TabIndex = 27
        Me.PictureBoxLogo.TabStop = False
        Me.PictureBoxLogo.Visible = False
        '
        'frmViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.PictureBoxLogo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.Flash)
        Me.Controls.Add(Me.wmvideo)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.wmAudio)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmViewer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Player"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.wmvideo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Flash, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.wmAudio, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' The form and the Flash control share this menu, and its only item is the Stop entry; its ESC
    ''' text is display only and does not bind the Escape key.
    ''' </summary>
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' In Marquee style the bar animates continuously, and Windows Forms ignores Value and Maximum
    ''' for drawing, so the 5 and 10 set in InitializeComponent do not show.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    ''' <summary>
    ''' InitializeComponent creates wmvideo, Flash, wmAudio and PictureBoxLogo with Visible set to
    ''' False, so each stays hidden until code shows it.
    ''' </summary>
    Friend WithEvents wmvideo As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents Flash As AxShockwaveFlashObjects.AxShockwaveFlash
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents wmAudio As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents PictureBoxLogo As System.Windows.Forms.PictureBox

    Public Property CurrentPlaylist() As clsLocalDatabase.Schedule()
        Get
            ' Returns the stored array itself, not a copy, so a caller that changes its elements
            ' changes the form's state.
            Return _CurrentPlaylist
        End Get
        Set(ByVal value As clsLocalDatabase.Schedule())
            ' There is no length or Nothing check, so a shorter array or Nothing is stored as
            ' given in place of the three-slot array.
            _CurrentPlaylist = value
        End Set
    End Property

    ''' <summary>
    ''' FormClosed is raised only after the form has closed, so CompletelyStopped cannot become True
    ''' while the form is still shown.
    ''' </summary>
    Private Sub frmViewer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        myLogging.LogDebug("FormClosed 1")
        ' The flag is set after the log call, so if logging throws, the flag stays False.
        CompletelyStopped = True
    End Sub

End Class
