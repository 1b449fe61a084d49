Imports System.ComponentModel
Imports System.ServiceProcess
Imports System.IO
Imports System.Threading
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Windows.Forms
''' <summary>
''' RunInstaller(True) lets installer tools such as InstallUtil find this class and run the child
''' installers it adds to Installers.
''' </summary>
<RunInstaller(True)> _
Public Class ProjectInstaller
    Inherits System.Configuration.Install.Installer

    ''' <summary>
    ''' The constructor calls InitializeComponent, so the service account, name and start mode are
    ''' set before any install event handler below runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Designer.
        InitializeComponent()

    End Sub

    'Installer overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base installer is disposed even when disposing the
            ' component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller()
        Me.ServiceInstaller1 = New System.ServiceProcess.ServiceInstaller()
        '
        'ServiceProcessInstaller1
        '
        Me.ServiceProcessInstaller1.Account = System.ServiceProcess.ServiceAccount.LocalSystem
        Me.ServiceProcessInstaller1.Password = Nothing
        Me.ServiceProcessInstaller1.Username = Nothing
        '
        'ServiceInstaller1
        '
        Me.ServiceInstaller1.DisplayName = "MileLio Server Service"
        Me.ServiceInstaller1.ServiceName = "MileLio Server Service"
        Me.ServiceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'ProjectInstaller
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.ServiceProcessInstaller1, Me.ServiceInstaller1})

    End Sub

    Friend WithEvents ServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    ''' <summary>
    ''' Its DisplayName is also used by the stop handlers below to find the installed service.
    ''' </summary>
    Friend WithEvents ServiceInstaller1 As System.ServiceProcess.ServiceInstaller

    ''' <summary>
    ''' Runs after the service is registered: it creates the ValneRio folder, opens it to everyone,
    ''' shows the settings form, then opens settings.ini to everyone; errors outside the inner block
    ''' are ignored.
    ''' </summary>
    Private Sub ProjectInstaller_AfterInstall(ByVal sender As Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.AfterInstall
        Try
            ' grant access to the common application data directory
            Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ValneRio"
            If Directory.Exists(sPath) = False Then Directory.CreateDirectory(sPath)

            ' The world SID is translated to its account name on this machine, so the rule names
            ' the Everyone group in whatever language the system uses.
            Dim id As New SecurityIdentifier( _
            WellKnownSidType.WorldSid, Nothing)
            Dim account As NTAccount = _
            TryCast(id.Translate(GetType(NTAccount)), NTAccount)
            Dim name As String = account.ToString()
            Dim rule As New FileSystemAccessRule(name, FileSystemRights.FullControl, AccessControlType.Allow)
            Dim DirSec As New DirectorySecurity(sPath, AccessControlSections.Group)
            DirSec.AddAccessRule(rule)
            Directory.SetAccessControl(sPath, DirSec)

            ' ShowDialog blocks, so installation waits here until the user closes the settings
            ' form.
            Dim rsdSiteSettings As New frmSettings
            rsdSiteSettings.ShowDialog()
            rsdSiteSettings.Dispose()

            ' add security to the settings file for the everyone group, this grants access for all users
            Try
                Thread.Sleep(1000)
                Dim sFileName As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ValneRio\settings.ini"
                ' Passing True makes SetSecurity create an empty settings.ini when none exists, so
                ' the permission is applied either way.
                SetSecurity(True, sFileName)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates the file by appending empty text when asked, then, only if it exists, reads its
    ''' current ACL, adds an Allow FullControl rule for the group named "Everyone" and writes it
    ''' back; all errors are ignored.
    ''' </summary>
    Private Sub SetSecurity(ByVal CreateFile As Boolean, ByVal filename As String)
        Try
            If (CreateFile) Then
                If ( _
                Not (File.Exists(filename))) Then My.Computer.FileSystem.WriteAllText(filename, "", True)
            End If
            If (File.Exists(filename)) Then
                Const adminGroup As String = "Everyone"
                Const allAccess As FileSystemRights = FileSystemRights.FullControl
                Dim AC As AccessControlType = AccessControlType.Allow
                Dim fs As FileSecurity = File.GetAccessControl(filename)
                fs.AddAccessRule(New FileSystemAccessRule(adminGroup, allAccess, AC))
                File.SetAccessControl(filename, fs)
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Each service handler stops the service if it is running and waits with no time limit for
    ''' Stopped; if no such service exists, reading Status throws and the empty Catch skips the
    ''' rest.
    ''' </summary>
    Private Sub ProjectInstaller_AfterUninstall(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.AfterUninstall
        Try
            ' ServiceController accepts a service or display name; here both installer names are
            ' the same string.
            Dim ctl As ServiceController = New ServiceController(ServiceInstaller1.DisplayName)
            If ctl.Status = ServiceControllerStatus.Running Then
                ctl.Stop()
                ctl.WaitForStatus(ServiceControllerStatus.Stopped)
            End If
            ctl.Close()
            ctl.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same stop-and-wait steps, run before the service is installed.
    ''' </summary>
    Private Sub ProjectInstaller_BeforeInstall(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.BeforeInstall
        Try
            Dim ctl As ServiceController = New ServiceController(ServiceInstaller1.DisplayName)
            If ctl.Status = ServiceControllerStatus.Running Then
                ctl.Stop()
                ctl.WaitForStatus(ServiceControllerStatus.Stopped)
            End If
            ctl.Close()
            ctl.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same steps again, so the service is stopped before it is removed.
    ''' </summary>
    Private Sub ProjectInstaller_BeforeUninstall(ByVal sender As System.Object, ByVal e As System.Configuration.Install.InstallEventArgs) Handles MyBase.BeforeUninstall
        Try
            Dim ctl As ServiceController = New ServiceController(ServiceInstaller1.DisplayName)
            If ctl.Status = ServiceControllerStatus.Running Then
                ctl.Stop()
                ctl.WaitForStatus(ServiceControllerStatus.Stopped)
            End If
            ctl.Close()
            ctl.Dispose()
        Catch ex As Exception
        End Try
    End Sub
End Class
