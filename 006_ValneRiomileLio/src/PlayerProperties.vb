Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Property grid object for one player, like GroupProperties for a group. The values are copied
''' from the player at construction; edits stay in this object and raise Changed, and PlayerTab
''' copies them back into the player when it saves.
''' </summary>
Public Class PlayerProperties
    ''' <summary>
    ''' The player the values were copied from; AssignmentsEditor reads it from the grid's selected
    ''' object and hands it to AssignmentEditor.
    ''' </summary>
    Public _player As IServer.Player
    Public Event Changed()

    ''' <summary>One per instance like GroupProperties.AssignmentsChanged; each constructor resets it.</summary>
    Public AssignmentsChanged As Boolean
    ''' <summary>
    ''' Shared, so every PlayerProperties instance sees one playlist and one ticker collection.
    ''' Setting Playlists or Tickers on any instance replaces them for all instances, and
    ''' AssignmentsEditor reads these shared fields directly.
    ''' </summary>
    Public Shared _playlists As Collection
    Public Shared _Tickers As Collection
    ''' <summary>
    ''' Not copied from the player in the constructor; it stays Nothing until the Assignments
    ''' property is set.
    ''' </summary>
    Private _Assignments As Collection

    Private _name, _description, _autologonusername, _autologonpassword As String
    Private _programtype As IServer.ProgramType
    ''' <summary>
    ''' _enabled holds the player's FolderSynchronization flag, shown as Enabled under the Folder
    ''' synchronization category.
    ''' </summary>
    Private _hiderecyclebin, _autologon, _energysavemode, _objectresize, _enabled, _logusage As Boolean
    Private _screencapture As IServer.ScreenCapture
    Private _displaymonitor As Double
    Private _schedule As IServer.PlayerSynchronizeSchedule
    Private _time, _remotefolder, _localfolder, _homefolder, _tempfolder As String
    Private _input As IServer.TVInput
    Private _upload As IServer.FTPUploadPlayersMode
    Private _ftpserver, _ftpfolder, _ftpusername, _ftppassword, _ftpfilename As String
    Private _backcolor As Color

    ''' <summary>
    ''' The fields are filled directly rather than through the properties, so building the object
    ''' never raises Changed.
    ''' </summary>
    Public Sub New(ByVal value As IServer.Player)
        _player = value
        With value
            _name = .Name : _description = .Description : _programtype = .ProgramType
            _hiderecyclebin = .HideRecycleBin : _autologon = .AutoLogon
            _autologonusername = .AutoLogonUsername : _autologonpassword = .AutoLogonPassword
            _energysavemode = .MonitorEnergySaveMode : _screencapture = .MonitorScreenCapture
            _displaymonitor = .DisplayMonitor : _objectresize = .PowerPointObjectResize
            _enabled = .FolderSynchronization : _schedule = .SynchronizeSchedule
            ' SynchronizeAt is seconds after midnight (the player adds it to today's date).
            _time = Date.MinValue.AddSeconds(.SynchronizeAt).ToString("HH:mm")
            _remotefolder = .RemoteFolder : _localfolder = .LocalFolder : _input = .TVInput
            _upload = .FTPUpload : _ftpserver = .FTPServer : _ftpfolder = .FTPFolder
            _ftpusername = .FTPUsername : _ftppassword = .FTPPassword : _ftpfilename = .FTPFilename
            _logusage = .LogUsage : _homefolder = .HomeFolder : _tempfolder = .TempFolder
            _backcolor = .BackColor
        End With
        AssignmentsChanged = False
    End Sub

    ''' <summary>
    ''' Every browsable property follows this pattern. Category groups the rows in the PropertyGrid,
    ''' and Description is shown in its help pane. The setter stores the value and raises Changed
    ''' even when the new value equals the old one.
    ''' </summary>
    <Category("Identification"), Description("The computer name of the player")> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            ' With no handler attached, RaiseEvent does nothing, so the object also works on its
            ' own.
            _name = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Identification"), Description("Enter the description of the player")> _
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Program"), Description("The program the player runs")> _
    Public Property ProgramType() As IServer.ProgramType
        Get
            Return _programtype
        End Get
        Set(ByVal value As IServer.ProgramType)
            _programtype = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Program"), Description("Hide the recycle bin on the player's desktop")> _
    Public Property HideRecycleBin() As Boolean
        Get
            Return _hiderecyclebin
        End Get
        Set(ByVal value As Boolean)
            _hiderecyclebin = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Program"), Description("Keep a log of what the player showed")> _
    Public Property LogUsage() As Boolean
        Get
            Return _logusage
        End Get
        Set(ByVal value As Boolean)
            _logusage = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Program"), Description("Home folder of the player")> _
    Public Property HomeFolder() As String
        Get
            Return _homefolder
        End Get
        Set(ByVal value As String)
            _homefolder = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Program"), Description("Folder for temporary files of the player")> _
    Public Property TempFolder() As String
        Get
            Return _tempfolder
        End Get
        Set(ByVal value As String)
            _tempfolder = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' DisplayName only changes the label in the grid; code still uses the property name AutoLogon.
    ''' </summary>
    <Category("Auto logon"), DisplayName("Enabled"), Description("Log on automatically when the player starts")> _
    Public Property AutoLogon() As Boolean
        Get
            Return _autologon
        End Get
        Set(ByVal value As Boolean)
            _autologon = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Auto logon"), DisplayName("Username"), Description("User name for the automatic logon")> _
    Public Property AutoLogonUsername() As String
        Get
            Return _autologonusername
        End Get
        Set(ByVal value As String)
            _autologonusername = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' PasswordPropertyText only masks the value in the grid; the getter still returns the full
    ''' text.
    ''' </summary>
    <Category("Auto logon"), DisplayName("Password"), PasswordPropertyText(True), Description("Password for the automatic logon")> _
    Public Property AutoLogonPassword() As String
        Get
            Return _autologonpassword
        End Get
        Set(ByVal value As String)
            _autologonpassword = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Monitor"), Description("Let the monitor save energy")> _
    Public Property EnergySaveMode() As Boolean
        Get
            Return _energysavemode
        End Get
        Set(ByVal value As Boolean)
            _energysavemode = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Monitor"), Description("Send screen captures (thumbnails) to the server")> _
    Public Property ScreenCapture() As IServer.ScreenCapture
        Get
            Return _screencapture
        End Get
        Set(ByVal value As IServer.ScreenCapture)
            _screencapture = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' Typed as Double like the player's DisplayMonitor; the grid accepts any number here.
    ''' </summary>
    <Category("Monitor"), Description("The monitor the player shows on")> _
    Public Property DisplayMonitor() As Double
        Get
            Return _displaymonitor
        End Get
        Set(ByVal value As Double)
            _displaymonitor = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Monitor"), Description("The background colour of the player")> _
    Public Property BackColor() As Color
        Get
            Return _backcolor
        End Get
        Set(ByVal value As Color)
            _backcolor = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("PowerPoint"), Description("Resize the objects of a presentation to the screen")> _
    Public Property ObjectResize() As Boolean
        Get
            Return _objectresize
        End Get
        Set(ByVal value As Boolean)
            _objectresize = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' Enabled stands for the player's FolderSynchronization flag.
    ''' </summary>
    <Category("Folder synchronization"), Description("Synchronize the local folder with the remote folder")> _
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Folder synchronization"), Description("When to synchronize")> _
    Public Property Schedule() As IServer.PlayerSynchronizeSchedule
        Get
            Return _schedule
        End Get
        Set(ByVal value As IServer.PlayerSynchronizeSchedule)
            _schedule = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' Free text: the setter takes any string without checking it. Only TimeStringToNumeric
    ''' interprets it.
    ''' </summary>
    <Category("Folder synchronization"), Description("Time of day (HH:mm) to synchronize, with schedule AtTime")> _
    Public Property Time() As String
        Get
            Return _time
        End Get
        Set(ByVal value As String)
            _time = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>Time as seconds after midnight, the form Player.SynchronizeAt holds.</summary>
    <Browsable(False)> _
    Public ReadOnly Property TimeStringToNumeric() As Double
        Get
            Dim t As Date
            ' TryParse uses the current culture. For "08:30" it gives today's date at 8:30, and
            ' TimeOfDay.TotalSeconds then drops the date to give 30600. Text that does not parse,
            ' such as an empty string, yields 0, which is midnight.
            If Date.TryParse(_time, t) Then Return t.TimeOfDay.TotalSeconds
            Return 0
        End Get
    End Property

    <Category("Folder synchronization"), Description("The folder to copy from")> _
    Public Property RemoteFolder() As String
        Get
            Return _remotefolder
        End Get
        Set(ByVal value As String)
            _remotefolder = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Folder synchronization"), Description("The folder on the player to copy to")> _
    Public Property LocalFolder() As String
        Get
            Return _localfolder
        End Get
        Set(ByVal value As String)
            _localfolder = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("Television"), Description("The input of the television card")> _
    Public Property Input() As IServer.TVInput
        Get
            Return _input
        End Get
        Set(ByVal value As IServer.TVInput)
            _input = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("FTP upload"), Description("When the player uploads")> _
    Public Property Upload() As IServer.FTPUploadPlayersMode
        Get
            Return _upload
        End Get
        Set(ByVal value As IServer.FTPUploadPlayersMode)
            _upload = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' Server, Folder, Username, Password and Filename are the FTP upload settings; only their
    ''' category shows this in the grid.
    ''' </summary>
    <Category("FTP upload"), Description("FTP server")> _
    Public Property Server() As String
        Get
            Return _ftpserver
        End Get
        Set(ByVal value As String)
            _ftpserver = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("FTP upload"), Description("Folder on the FTP server")> _
    Public Property Folder() As String
        Get
            Return _ftpfolder
        End Get
        Set(ByVal value As String)
            _ftpfolder = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("FTP upload"), Description("FTP user name")> _
    Public Property Username() As String
        Get
            Return _ftpusername
        End Get
        Set(ByVal value As String)
            _ftpusername = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("FTP upload"), PasswordPropertyText(True), Description("FTP password")> _
    Public Property Password() As String
        Get
            Return _ftppassword
        End Get
        Set(ByVal value As String)
            _ftppassword = value : RaiseEvent Changed()
        End Set
    End Property

    <Category("FTP upload"), Description("File name to upload")> _
    Public Property Filename() As String
        Get
            Return _ftpfilename
        End Get
        Set(ByVal value As String)
            _ftpfilename = value : RaiseEvent Changed()
        End Set
    End Property

    ''' <summary>
    ''' The Editor attribute makes the grid show an ellipsis button on this row, which runs
    ''' AssignmentsEditor.EditValue.
    ''' </summary>
    <Category("Playlists"), Description("Assigned playlists to this player."), _
        Editor(GetType(AssignmentsEditor), GetType(UITypeEditor))> _
    Public Property Assignments() As Collection
        Get
            Return _Assignments
        End Get
        Set(ByVal value As Collection)
            ' As in GroupProperties: Changed only when an editor has changed the assignments.
            If AssignmentsChanged Then RaiseEvent Changed()
            ' The value is stored whether or not Changed was raised. Because Changed fires first,
            ' a handler that reads Assignments during the event still sees the previous
            ' collection.
            _Assignments = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the grid. This instance property reads and writes the Shared field, so it
    ''' affects every PlayerProperties object.
    ''' </summary>
    <Browsable(False)> _
    Public Property Playlists() As Collection
        Get
            Return _playlists
        End Get
        Set(ByVal value As Collection)
            _playlists = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property Tickers() As Collection
        Get
            Return _Tickers
        End Get
        Set(ByVal value As Collection)
            _Tickers = value
        End Set
    End Property

    ''' <summary>The grid's Assignments editor, as GroupProperties.AssignmentsEditor does for a group.</summary>
    Friend Class AssignmentsEditor
        Inherits UITypeEditor
        ''' <summary>
        ''' Modal means the grid shows an ellipsis button and, on click, calls EditValue to open a
        ''' dialog.
        ''' </summary>
        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' GetService returns Object, and the assignment converts it implicitly. Without the
            ' service, Nothing is returned rather than the current value.
            Dim edSvc As IWindowsFormsEditorService = provider.GetService(GetType(IWindowsFormsEditorService))
            If edSvc Is Nothing Then Return Nothing
            Dim f As New AssignmentEditor
            ' context.Instance is typed as Object, so _player is read late-bound; this works
            ' because the grid's selected object is a PlayerProperties.
            f.Player = context.Instance._player
            f.Playlists = PlayerProperties._playlists
            f.Tickers = PlayerProperties._Tickers
            ' The editor receives the current collection object itself; nothing here makes a copy
            ' of it.
            f.Assignments = value
            ' Showing the form through the editor service makes it modal to the property grid.
            If edSvc.ShowDialog(f) = DialogResult.OK Then
                ' On OK the editor's collection becomes the result, and the grid then assigns it
                ' through the Assignments setter. On Cancel the original value is returned
                ' unchanged.
                value = f.Assignments
                ' The flag must be set here, before EditValue returns, because the setter checks
                ' it when the grid assigns the result; it is set on the same instance the grid
                ' assigns to.
                If f.Changed Then context.Instance.AssignmentsChanged = True
            End If
            ' Returning the value is what lets the grid call the Assignments setter with the
            ' result.
            Return value
        End Function
    End Class
End Class
