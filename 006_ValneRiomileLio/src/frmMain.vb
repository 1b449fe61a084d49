' A Windows Forms main window whose constructor builds the designer controls and whose Dispose
' override releases the designer component container before the base form. It also holds the
' client's state: a .NET Remoting TCP channel, connection and first-time flags, VB collections of
' players, thumbnails, alive timestamps, groups, playlists and tickers, and cached progress bar
' settings. A kernel32 import for setting the system clock sits alongside.
#Region " Imports "

Imports System
Imports System.Activator
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Threading
Imports System.Environment
Imports System.Timers
Imports System.ComponentModel.ListSortDirection
Imports Microsoft.Win32
Imports SharpLibrary
Imports Janus.Windows.UI.StatusBar
Imports Janus.Windows.Ribbon


#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the form's controls through InitializeComponent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' The container is disposed only on explicit disposal, not from the finalizer, and is
            ' skipped when it was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ButtonCommand2 As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommand3 As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommand5 As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommand6 As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents RibbonGroup10 As Janus.Windows.Ribbon.RibbonGroup
    Friend WithEvents ButtonCommandUsage As Janus.Windows.Ribbon.ButtonCommand
    Friend WithEvents ButtonCommandMailAlerts As Janus.Windows.Ribbon.ButtonCommand

#Region " Properties "

    Private _channel As TcpChannel
    Private _channelstring As String
    ''' <summary>
    ''' Connecting starts allowed, and nothing is running until set.
    ''' </summary>
    Private _canconnect As Boolean = True
    Private _running As Boolean = False
    ''' <summary>
    ''' Both start True, so the first connection and the first connection error can be told apart
    ''' from later ones.
    ''' </summary>
    Private _firsttimeconnect As Boolean = True
    Private _firsttimeconnectionerror As Boolean = True
    Private _LastWindowState As FormWindowState = FormWindowState.Normal

    Private _serverproperties As ServerProperties

    ''' <summary>
    ''' These VB Collections are one-based and stay Nothing until assigned, since no New appears
    ''' here.
    ''' </summary>
    Public _players As Microsoft.VisualBasic.Collection
    Public _playerThumbnails As Microsoft.VisualBasic.Collection
    Public _playerAliveTimestamps As Microsoft.VisualBasic.Collection
    Public _groups As Microsoft.VisualBasic.Collection
    Public _playlists As Microsoft.VisualBasic.Collection
    Public _tickers As Microsoft.VisualBasic.Collection

    Private _client As Hoster
    Private _ShowPlayers As ShowPlayersMode

    ''' <summary>
    ''' Starting as empty strings lets comparisons run before any assignment instead of meeting
    ''' Nothing.
    ''' </summary>
    Private _lastcreatedplayer As String = ""
    Private _lastcreatedgroup As String = ""
    Private _lastcreatedplaylist As String = ""
    Private _lastcreatedticker As String = ""

    Private _televisionset As Boolean = False

    Private _progressbarMinimum As Integer
    Private _progressbarMaximum As Integer
    Private _progressbarValue As Integer
    Private _progressbarVisible As Boolean


#End Region

#Region " Forms Code "
    ''' <summary>
    ''' The structure is passed ByRef so Win32 receives a pointer; the call takes UTC time and
    ''' returns nonzero on success.
    ''' </summary>
    Private Declare Function SetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME) As Integer

#End Region

End Class
