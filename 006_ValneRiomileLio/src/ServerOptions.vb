' Holds server-wide settings for archiving, player thumbnails, authentication strings, FTP
' thumbnail upload, the default allocation period and mapped network drives. Component-model
' attributes group these settings into categories, with display names and descriptions, so a
' property grid can show them. Most properties pass straight through to private fields. Threshold,
' UsageDelete, ArchiveDelete and SendInterval throw on out-of-range input and keep their old value
' when they do. MappedDrives is backed by a Shared field, so every instance sees one collection,
' and the nested MappedDrivesEditor lets the grid edit it through a modal dialog.
Imports System.Drawing.Design
Imports System.ComponentModel

Public Class ServerOptions
    Private _ArchiveEnabled As Boolean
    Private _ArchiveAction As enumArchiveAction
    Private _ArchiveThreshold As Double
    Private _UsageDelete As Double
    Private _ArchiveDelete As Double
    Private _SendInterval As Double
    Private _SendThumbnails As Boolean
    Private _DeadAfter As Double
    Private _AuthenticationStringSchedulers As String
    Private _AuthenticationStringPlayers As String
    ''' <summary>
    ''' _FTPUpload is the only field here with an initial value, so a new instance reports
    ''' OnlyOnIdle for Upload until it is changed.
    ''' </summary>
    Private _FTPUpload As ValneRio.MileLio.Server.FTPUploadPlayersMode = ValneRio.MileLio.Server.FTPUploadPlayersMode.OnlyOnIdle
    Private _FTPServer As String
    Private _FTPFolder As String
    Private _FTPUsername As String
    Private _FTPPassword As String
    ''' <summary>
    ''' Like _ArchiveAction, this field starts at 0 and stays there until DefaultPeriod is assigned.
    ''' </summary>
    Private _DefaultPeriod As enumDefaultAllocationPeriod
    ''' <summary>
    ''' Public and Shared, so there is one collection for the whole process. Every ServerOptions
    ''' instance reads and writes it through MappedDrives, and MappedDrivesEditor reads it directly.
    ''' </summary>
    Public Shared _MappedDrives As Collection

    ''' <summary>
    ''' Values start at 1, so the default 0 held by an unassigned enumArchiveAction field matches no
    ''' named member.
    ''' </summary>
    Public Enum enumArchiveAction
        Delete = 1
        Archive = 2
    End Enum
    Public Enum enumDefaultAllocationPeriod
        OneDay = 1
        OneWeek = 2
        OneMonth = 3
        OneYear = 4
        Infinitive = 5
    End Enum

    <Category("Archive data"), Description("Turn archiving of old information on or off."), _
    DefaultValue(""), Browsable(True), DesignOnly(False), _
    [ReadOnly](False), Bindable(False)> _
    Public Property Enabled() As Boolean
        Get
            Return _ArchiveEnabled
        End Get
        Set(ByVal Value As Boolean)
            _ArchiveEnabled = Value
        End Set
    End Property
    <Category("Archive data"), Description("What to do with archive information?"), _
     Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), Bindable(False)> _
    Public Property Action() As enumArchiveAction
        Get
            Return _ArchiveAction
        End Get
        Set(ByVal Value As enumArchiveAction)
            _ArchiveAction = Value
        End Set
    End Property
    <Category("Archive data"), Description("After how days information should be archived?"), _
     Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), Bindable(False)> _
   Public Property Threshold() As Double
        Get
            Return _ArchiveThreshold
        End Get
        Set(ByVal Value As Double)
            ' Zero is accepted and only negatives throw. For example, -1 raises the exception,
            ' while 0 and 30 are both stored.
            If Value < 0 Then
                Throw New Exception("Threshold should be a positive value.")
            Else
                _ArchiveThreshold = Value
            End If
        End Set
    End Property
    <Category("Archive data"), Description("After how days information should be permanently removed from the usage database?"), _
    DisplayName("Usage delete"), Browsable(True), DefaultValue(""), DesignOnly(True), _
    [ReadOnly](False), Bindable(False)> _
   Public Property UsageDelete() As Double
        Get
            Return _UsageDelete
        End Get
        Set(ByVal Value As Double)
            ' Follows the same rule as Threshold: a negative value throws with the same message,
            ' and zero or more is stored.
            If Value < 0 Then
                Throw New Exception("Threshold should be a positive value.")
            Else
                _UsageDelete = Value
            End If
        End Set
    End Property
    <Category("Archive data"), Description("After how days information should be permanently removed from the archive? Set to 0 to disable the automatic deletion."), _
     Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), _
     DisplayName("Archive delete"), Bindable(False)> _
       Public Property ArchiveDelete() As Double
        Get
            Return _ArchiveDelete
        End Get
        Set(ByVal Value As Double)
            ' The description says 0 disables automatic archive deletion, so zero has to stay
            ' accepted here. Only negative values are rejected.
            If Value < 0 Then
                Throw New Exception("Threshold should be a positive value.")
            Else
                _ArchiveDelete = Value
            End If
        End Set
    End Property
    <Category("Players"), Description("Send player thumbnail interval in seconds."), _
    Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), Bindable(False), _
    DisplayName("Send interval")> _
   Public Property SendInterval() As Double
        Get
            Return _SendInterval
        End Get
        Set(ByVal Value As Double)
            ' The lower bound is 1, not 0. A value of 0.5 throws, while 1 and 1.5 are stored, so
            ' fractional seconds at or above one are allowed.
            If Value < 1 Then
                Throw New Exception("Interval should have minimum of 1 seconds.")
            Else
                _SendInterval = Value
            End If
        End Set
    End Property
    <Category("Players"), Description("Turn on or off sending of player thumbnails."), _
    Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), Bindable(False), _
    DisplayName("Send thumbnails")> _
   Public Property SendThumbnails() As Boolean
        Get
            Return _SendThumbnails
        End Get
        Set(ByVal Value As Boolean)
            _SendThumbnails = Value
        End Set
    End Property
    <Category("Players"), Description("A player is considered inactive after n seconds."), _
    Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), Bindable(False), _
    DisplayName("Dead after")> _
   Public Property DeadAfter() As Double
        Get
            Return _DeadAfter
        End Get
        Set(ByVal Value As Double)
            ' Unlike the other numeric settings, this value has no range check, so zero or
            ' negative values are stored as given.
            _DeadAfter = Value
        End Set
    End Property
    ''' <summary>
    ''' PasswordPropertyText only masks the text shown in the grid. The field holds the string
    ''' exactly as entered.
    ''' </summary>
    <Category("Authentication strings"), Description("Authentication string for scheduler applications in order to restrict access to the server. Leave empty for none."), _
    Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), Bindable(False), _
     PasswordPropertyText(True), DisplayName("Scheduler authentication")> _
    Public Property SchedulerAuthentication() As String
        Get
            Return _AuthenticationStringSchedulers
        End Get
        Set(ByVal Value As String)
            _AuthenticationStringSchedulers = Value
        End Set
    End Property
    <Category("Authentication strings"), Description("Authentication string for player applications in order to restrict access to the server. Leave empty for none."), _
    Browsable(True), DefaultValue(""), DesignOnly(True), [ReadOnly](False), Bindable(False), _
     PasswordPropertyText(True), DisplayName("Player authentication")> _
    Public Property PlayerAuthentication() As String
        Get
            Return _AuthenticationStringPlayers
        End Get
        Set(ByVal Value As String)
            _AuthenticationStringPlayers = Value
        End Set
    End Property
    <Category("Thumbnail upload via FTP (default settings)"), Description("Indicate which players should upload their thumbnails."), _
    DesignOnly(False), [ReadOnly](False), Browsable(True), DefaultValue(""), _
    Bindable(False)> _
    Public Property Upload() As MileLio.Server.FTPUploadPlayersMode
        Get
            Return _FTPUpload
        End Get
        Set(ByVal Value As MileLio.Server.FTPUploadPlayersMode)
            _FTPUpload = Value
        End Set
    End Property
    <Category("Thumbnail upload via FTP (default settings)"), Description("Name or IP address of the FTP server."), _
    DesignOnly(False), [ReadOnly](False), Browsable(True), DefaultValue(""), _
    Bindable(False)> _
    Public Property Server() As String
        Get
            Return _FTPServer
        End Get
        Set(ByVal Value As String)
            _FTPServer = Value
        End Set
    End Property
    <Category("Thumbnail upload via FTP (default settings)"), Description("Folder at the FTP server."), _
    DesignOnly(False), [ReadOnly](False), Browsable(True), DefaultValue(""), _
    Bindable(False)> _
    Public Property Folder() As String
        Get
            Return _FTPFolder
        End Get
        Set(ByVal Value As String)
            _FTPFolder = Value
        End Set
    End Property
    <Category("Thumbnail upload via FTP (default settings)"), Description("Username to log on to the FTP server."), _
    DesignOnly(False), [ReadOnly](False), Browsable(True), DefaultValue(""), _
    Bindable(False)> _
    Public Property Username() As String
        Get
            Return _FTPUsername
        End Get
        Set(ByVal Value As String)
            _FTPUsername = Value
        End Set
    End Property
    <Category("Thumbnail upload via FTP (default settings)"), Description("Associated password to log on to the FTP server."), _
    DesignOnly(False), [ReadOnly](False), Browsable(True), DefaultValue(""), _
    Bindable(False), _
    PasswordPropertyText(True)> _
    Public Property Password() As String
        Get
            Return _FTPPassword
        End Get
        Set(ByVal Value As String)
            _FTPPassword = Value
        End Set
    End Property
    <Category("Allocations"), Description("Default period of an allocation."), _
    DesignOnly(False), [ReadOnly](False), Browsable(True), DefaultValue(""), _
    Bindable(False), DisplayName("Default period")> _
    Public Property DefaultPeriod() As enumDefaultAllocationPeriod
        Get
            Return _DefaultPeriod
        End Get
        Set(ByVal Value As enumDefaultAllocationPeriod)
            _DefaultPeriod = Value
        End Set
    End Property
    ''' <summary>
    ''' The Editor attribute makes the property grid open MappedDrivesEditor for this Collection
    ''' instead of its default editing.
    ''' </summary>
    <Category("Network"), Description("Server mapped network drives translations."), _
    DesignOnly(False), [ReadOnly](False), Browsable(True), _
    Bindable(False), DefaultValue(""), _
    Editor(GetType(MappedDrivesEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property MappedDrives() As Collection
        Get
            ' Both the getter and the setter use the Shared field, so assigning through one
            ' instance replaces the collection that all instances see.
            Return _MappedDrives
        End Get
        Set(ByVal value As Collection)
            _MappedDrives = value
        End Set
    End Property

    ''' <summary>
    ''' Connects the property grid to the MappedDriveEditor form. GetEditStyle requests a modal
    ''' dialog, and EditValue shows the dialog and returns the edited collection.
    ''' </summary>
    Friend Class MappedDrivesEditor
        Inherits UITypeEditor

        Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal 'Double-click or click on the dotted box to bring up our interface
        End Function

        Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            ' The grid supplies an IWindowsFormsEditorService through the provider, and without
            ' that service no dialog can be shown.
            Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            If editorService Is Nothing Then
                ' When no editor service is available, this returns Nothing rather than the
                ' incoming value.
                Return Nothing
            Else
                Dim EditData As Collection
                If value Is Nothing Then
                    EditData = Nothing
                Else
                    EditData = CType(value, Collection)
                End If

                Dim EditorForm As New MappedDriveEditor
                ' The form is seeded from the Shared _MappedDrives field, not from the value
                ' argument, so it starts from the process-wide collection.
                EditorForm.MappedDrives = _MappedDrives
                ' Only an OK result replaces value with the form's collection. Any other result
                ' returns the incoming value as it was.
                If editorService.ShowDialog(EditorForm) = Windows.Forms.DialogResult.OK Then
                    value = EditorForm.MappedDrives
                End If
                ' A form shown with ShowDialog is not disposed when it closes, so it is released
                ' here after its result has been read.
                EditorForm.Dispose()

                'Return the value, the value may be unchanged if the user clicked Cancel
                Return value
            End If
        End Function
    End Class
End Class
