' Holds the player's settings and applies the sound and folder-synchronisation settings.
' SoundEnabled and SoundVolume choose a path by OS major version: below 6 they go through the
' clsSound instance, otherwise they set mute or volume directly on each media control that
' myViewer currently holds. Sound failures are reported through myLogging.LogEvent as errors,
' while registry failures in SaveDataPointRegistryEntries are swallowed.
Imports ValneRio.mileLio.Common
Imports ValneRio.mileLio.Server
Imports System.Windows.Forms
Imports Microsoft.Win32

Public Class clsPlayer

    ''' <summary>
    ''' Defaults to the machine name, which SignalUsageThread sends with each usage report.
    ''' </summary>
    Public PlayerName As String = My.Computer.Name
    Public ScreenSaverMode As Boolean = False
    Public TaskbarWasHidden As Boolean = False
    Public Player As Player
    Public ThumbnailsEnabled As Boolean = True
    Public ThumbnailsInterval As Double = 10
    Public ConnectionDeadAfter As Double = 10
    ''' <summary>
    ''' Mute is the inverse of SoundOn; controls that are Nothing are skipped rather than raising
    ''' errors.
    ''' </summary>
    Public Sub SoundEnabled(ByVal SoundOn As Boolean)
        Try

            Dim OSVersion = System.Environment.OSVersion
            If OSVersion.Version.Major < 6 Then
                Sound.SetSound(Not SoundOn)
            Else

                If myViewer IsNot Nothing Then
                    If myViewer.wmvideo IsNot Nothing Then myViewer.wmvideo.settings.mute = Not SoundOn
                    If myViewer.wmAudio IsNot Nothing Then myViewer.wmAudio.settings.mute = Not SoundOn
                    If myViewer._ppmms IsNot Nothing Then myViewer._ppmms.wmMMS.settings.mute = Not SoundOn
                End If

            End If

        Catch ex As Exception
            myLogging.LogEvent("Failed to communicate with sound device: " & ex.Message, System.Diagnostics.EventLogEntryType.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Field initialisers run when the object is built, so Sound exists before either sound method
    ''' can run.
    ''' </summary>
    Private Sound As New clsSound
    ''' <summary>
    ''' Volume is passed unchanged to every target, so its range must suit both clsSound and each
    ''' control's volume setting.
    ''' </summary>
    Public Sub SoundVolume(ByVal Volume As Double)
        '  http://www.codeproject.com/KB/sound/LightAudio.aspx


        Try

            Dim OSVersion = System.Environment.OSVersion
            If OSVersion.Version.Major < 6 Then
                Sound.SetVolume(Volume)
            Else

                If myViewer IsNot Nothing Then
                    If myViewer.wmvideo IsNot Nothing Then myViewer.wmvideo.settings.volume = Volume
                    If myViewer.wmAudio IsNot Nothing Then myViewer.wmAudio.settings.volume = Volume
                    If myViewer._ppmms IsNot Nothing Then myViewer._ppmms.wmMMS.settings.volume = Volume
                    If myViewer._pptv IsNot Nothing Then myViewer._pptv.Volume = Volume
                End If

            End If

        Catch ex As Exception
            myLogging.LogEvent("Failed to communicate with sound device: " & ex.Message, System.Diagnostics.EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Writes both sync folders as string values under the current user's key, using empty strings
    ''' when folder synchronisation is off; the key is created first if missing.
    ''' </summary>
    Public Sub SaveDataPointRegistryEntries()

        Try

            Dim SubKey As String = "SOFTWARE\ValneRio\DataPoint RT 1.1"
            Dim RATKey As String = "HKEY_CURRENT_USER\" & SubKey

            'Remote Folder Synchronisation

            Dim RemoteSyncDir As String = ""
            If Player.FolderSynchronization = True Then RemoteSyncDir = Player.RemoteFolder

            If My.Computer.Registry.CurrentUser.OpenSubKey(SubKey) Is Nothing Then
                My.Computer.Registry.CurrentUser.CreateSubKey(SubKey)
            End If

            ' Besides the value, a subkey of the same name is created; SetValue then writes the
            ' value on the parent key through its full HKEY_CURRENT_USER path.
            My.Computer.Registry.CurrentUser.OpenSubKey(SubKey, True).CreateSubKey("RemoteSyncFolder")
            My.Computer.Registry.SetValue(RATKey, "RemoteSyncFolder", RemoteSyncDir, RegistryValueKind.String)

            'Local Folder

            Dim LocalSyncDir As String = ""
            If Player.FolderSynchronization = True Then LocalSyncDir = Player.LocalFolder

            If My.Computer.Registry.CurrentUser.OpenSubKey(SubKey) Is Nothing Then
                My.Computer.Registry.CurrentUser.CreateSubKey(SubKey)
            End If

            My.Computer.Registry.CurrentUser.OpenSubKey(SubKey, True).CreateSubKey("LocalSyncFolder")
            My.Computer.Registry.SetValue(RATKey, "LocalSyncFolder", LocalSyncDir, RegistryValueKind.String)

        Catch ex As Exception
        End Try

    End Sub
End Class
