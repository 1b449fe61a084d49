' Prepares the Windows session for a full-screen player. It hides or restores the taskbar and
' Start button, writes registry values for auto logon, balloon tips, low-disk warnings, the screen
' saver, the wallpaper, the error-reporting UI and video playback settings, manages a
' Startup-folder shortcut, and switches monitor power. AutoLogon and ShowBalloonTips use
' Is64BitOperatingSystem to choose a route: on 64-bit Windows they write through
' Write64BitRegistry, which goes via WMI with a 64-bit provider context, and otherwise through
' My.Computer.Registry, which the remaining registry methods always use. Most methods log failures
' through myLogging instead of throwing, but the startup-shortcut methods rethrow with a prefixed
' message. Taskbar visibility is mirrored into myPlayer.TaskbarWasHidden, and monitor power
' messages go to the window whose handle is in _mainformhandle.
Imports System.IO

#If CONFIG <> "Lite" Then
''' <summary>
''' The class is compiled only when the CONFIG symbol is not "Lite", so a Lite build has none of
''' these members.
''' </summary>
Public Class clsUI


    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Long, ByVal hWnd2 As Long, ByVal lpsz1 As String, ByVal lpsz2 As String) As Long
    Private Declare Function ShowWindow Lib "user32.dll" (ByVal hWnd As Integer, ByVal nCmdShow As Integer) As Integer

    ''' <summary>
    ''' Predefined root-key handle values, passed as the hDefKey argument of the StdRegProv methods
    ''' called in Write64BitRegistry.
    ''' </summary>
    Private Const HKEY_LOCAL_MACHINE = &H80000002
    Private Const HKEY_CURRENT_USER = &H80000001
    Private Declare Function fCreateShellLink Lib "vb6stkit.dll" (ByVal lpstrFolderName As String, ByVal lpstrLinkName As String, _
            ByVal lpstrLinkPath As String, ByVal lpstrLinkArguments As String, ByVal fPrivate As Long, _
            ByVal sParent As String) As Long

    ' Monitor on & off
    Private Const SC_MONITORPOWER As Long = &HF170&
    ''' <summary>
    ''' lParam values for SC_MONITORPOWER: -1 powers the display on and 2 turns it off.
    ''' </summary>
    Private Const MONITOR_ON As Long = -1
    Private Const MONITOR_OFF As Long = 2
    Private Const WM_SYSCOMMAND As Long = &H112
    ''' <summary>
    ''' SendMessage is synchronous, so the monitor methods return only after the target window has
    ''' processed the command.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32

    ''' <summary>
    ''' Restores the taskbar by locating the tray window by its class name and passing the show flag
    ''' to SetWindowPos.
    ''' </summary>
    Public Sub ShowTaskBar()
        ' With On Error Resume Next, a failed lookup or call is skipped silently, so the flag at
        ' the end is still cleared.
        On Error Resume Next
        Dim lngWinHandle As Integer
        Const SWP_SHOWWINDOW = &H40
        Dim ClassName As String = "Shell_traywnd"
        lngWinHandle = FindWindow(ClassName, vbNullString)

        'if the taskbar is never displayed on your apps then
        'put the SetWindowPos API twice before and after ShowWindows API
        SetWindowPos(lngWinHandle, 0, 0, 0, 0, 0, SWP_SHOWWINDOW)
        ' On Windows major version 6 and later, the Start button is its own top-level window of
        ' class "Button", so it must be shown separately; 5 is SW_SHOW.
        If Environment.OSVersion.Version.Major >= 6 Then
            lngWinHandle = FindWindow("Button", 0&)
            ShowWindow(lngWinHandle, 5&)
        End If
        ' The flag records the requested state, not a verified one, because errors above are
        ' ignored.
        myPlayer.TaskbarWasHidden = False
    End Sub

    'used to hide taskbar
    'NOTE: done each time your launch player.exe
    'or if your player app terminates abnormally, such as X windows btn(windows x-close)

    Public Sub HideTaskbar()
        ' Mirrors ShowTaskBar step for step, with the hide flag in place of the show flag and 0
        ' (SW_HIDE) for the Start button.
        On Error Resume Next
        Dim lngWinHandle As Integer
        Const SWP_HIDEWINDOW = &H80
        Dim ClassName As String = "Shell_traywnd"
        lngWinHandle = FindWindow(ClassName, vbNullString)
        SetWindowPos(lngWinHandle, 0, 0, 0, 0, 0, SWP_HIDEWINDOW)
        If Environment.OSVersion.Version.Major >= 6 Then
            lngWinHandle = FindWindow("Button", 0&)
            ShowWindow(lngWinHandle, 0&)
        End If
        myPlayer.TaskbarWasHidden = True

    End Sub

    Public Sub ShowRecycleBin()

    End Sub

    Public Sub HideRecycleBin()

    End Sub
    Public Sub DeleteDPICode()
        Dim f As String
        Dim settingsFile As INIFile
        f = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
        f = System.IO.Path.GetDirectoryName(f)
        f = System.IO.Path.GetDirectoryName(f)
        settingsFile = New INIFile(f & "\settings.ini")
        settingsFile.WriteString("Software\ValneRio\DataPoint RT 1.1", "ICode", "")
    End Sub


    ''' <summary>
    ''' Writes one registry item through WMI's StdRegProv so that the native 64-bit registry view is
    ''' reached even from a 32-bit process. Every call here is late-bound, so bad arguments surface
    ''' only at run time.
    ''' </summary>
    Public Sub Write64BitRegistry(strRegType As Object, strRootKey As Object, strKey As Object, strValueName As Object, strValue As Object)
        Dim myreg, swx, objSet, Key As Object
        swx = CreateObject("WbemScripting.SWbemNamedValueSet")
        ' The __ProviderArchitecture context value makes StdRegProv use the 64-bit view instead of
        ' the WOW64-redirected one.
        swx.Add("__ProviderArchitecture", 64) 'bitness


        objSet = CreateObject("Wbemscripting.SWbemLocator")
        'swx is nothing? http://stackoverflow.com/questions/21975301/invoke-wmi-object-methods-ignore-parameter-objects-null-on-retrieving-readi
        myreg = objSet.ConnectServer("", "root\default", "", "", , , , swx).Get("StdRegProv")

        ' UCase makes the type match case-insensitive; "reg_sz" selects SetStringValue just as
        ' "REG_SZ" does.
        Select Case UCase(strRegType)
            Case "KEY"
                Key = myreg.CreateKey(strRootKey, strKey)

            Case "REG_DWORD"
                Key = myreg.SetDWORDValue(strRootKey, strKey, strValueName, strValue)

            Case "REG_SZ"
                Key = myreg.SetStringValue(strRootKey, strKey, strValueName, strValue)

            Case "REG_EXPAND_SZ"
                Key = myreg.SetExpandedStringValue(strRootKey, strKey, strValueName, strValue)
        End Select

        ' StdRegProv methods return 0 on success and a nonzero error code otherwise. Failures are
        ' logged with that code, not thrown.
        If Key = 0 Then
            Debug.Print("Key Created Successfully")
        Else
            myLogging.LogEvent("Failed to write into registry: " & strKey & " " & strValueName & " returned " & Key, EventLogEntryType.Error)
        End If


    End Sub

    ''' <summary>
    ''' Takes the parent of the System folder (C:\Windows\System32 gives C:\Windows) and treats the
    ''' presence of a SysWOW64 subfolder there as the sign of 64-bit Windows.
    ''' </summary>
    Private Function Is64BitOperatingSystem() As Boolean
        Dim p As String
        p = IO.Path.GetDirectoryName(Environment.GetFolderPath(Environment.SpecialFolder.System))
        If IO.Directory.Exists(p & "\Syswow64") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method. Passing enabled as False
    ''' writes nothing, so any existing auto-logon values are left in place.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Sub AutoLogon(enabled As Boolean, Username As String, Password As String)
        Try

            '===============================
            'check 32/64 bit system
            '===============================

            If Is64BitOperatingSystem() Then
                ' All three values are strings; AutoAdminLogon "1" turns auto logon on using the
                ' stored user name and password.
                If enabled = True Then
                    Write64BitRegistry("REG_SZ", HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "DefaultUserName", Username)
                    Write64BitRegistry("REG_SZ", HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "DefaultPassword", Password)
                    Write64BitRegistry("REG_SZ", HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "AutoAdminLogon", "1")
                End If
            Else
                ' On 32-bit Windows there is no separate registry view, so the managed registry
                ' API writes directly. Writing under HKEY_LOCAL_MACHINE needs administrative
                ' rights.
                If enabled = True Then
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "DefaultUserName", Username, Microsoft.Win32.RegistryValueKind.String)
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "DefaultPassword", Password, Microsoft.Win32.RegistryValueKind.String)
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon", "AutoAdminLogon", "1", Microsoft.Win32.RegistryValueKind.String)
                End If
            End If

        Catch exc As UnauthorizedAccessException
            ' Lack of rights is logged as a warning, not an error. On the 64-bit route,
            ' Write64BitRegistry logs its own nonzero return codes, so those never reach this
            ' handler.
            myLogging.LogEvent("No permission to write AutoLogon information into the registry. " & exc.Message(), EventLogEntryType.Warning)
        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enabling sets EnableBalloonTips to 1 and EnableAutoTray to 0, which shows every
    ''' notification-area icon; disabling writes the opposite pair.
    ''' </summary>
    Public Sub ShowBalloonTips(enabled As Boolean)
        Try

            '===============================
            'check 32/64 bit system
            '===============================

            If Is64BitOperatingSystem() Then
                If enabled = True Then
                    Write64BitRegistry("REG_DWORD", HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "EnableBalloonTips", "1")
                    Write64BitRegistry("REG_DWORD", HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Explorer", "EnableAutoTray", "0")
                Else
                    Write64BitRegistry("REG_DWORD", HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "EnableBalloonTips", "0")
                    Write64BitRegistry("REG_DWORD", HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Explorer", "EnableAutoTray", "1")
                End If
            Else
                ' The string values are stored as REG_DWORD; the registry API converts "1" to the
                ' number 1.
                If enabled = True Then
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "EnableBalloonTips", "1", Microsoft.Win32.RegistryValueKind.DWord)
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer", "EnableAutoTray", "0", Microsoft.Win32.RegistryValueKind.DWord)
                Else
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\Advanced", "EnableBalloonTips", "0", Microsoft.Win32.RegistryValueKind.DWord)
                    My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer", "EnableAutoTray", "1", Microsoft.Win32.RegistryValueKind.DWord)
                End If
            End If

        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a shortcut in the current user's Startup folder, named after ccProgramName, that
    ''' points to Player.EXE beside the running executable.
    ''' </summary>
    Public Sub CreateStartupFile()
        Try
            Dim stLinkDirectory As String
            Dim stLinkName As String
            Dim stShortcutPath As String

            stLinkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
            stLinkName = ccProgramName & ".lnk"
            stShortcutPath = Path.GetDirectoryName(Application.ExecutablePath) & "\Player.EXE"

            'See if there are any existing files
            If File.Exists(stLinkDirectory & "\" & stLinkName) = False Then
                ' The name is passed without ".lnk" because CreateShortCut appends it, which keeps
                ' the created file matching the path checked above.
                CreateShortCut(stLinkDirectory, ccProgramName, stShortcutPath, "Launch " & ccProgramName)
            End If

        Catch ex As Exception
            ' The original error is rewrapped as a plain Exception that carries only its message.
            Throw New Exception("Could not create startup file. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the same path that CreateStartupFile checks. If no shortcut exists there, nothing
    ''' happens.
    ''' </summary>
    Public Sub DeleteStartupFile()
        Try
            Dim stLinkDirectory As String
            Dim stLinkName As String

            stLinkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Startup)
            stLinkName = stLinkDirectory & "\" & ccProgramName & ".lnk"

            'See if there are any existing files
            If File.Exists(stLinkName) = True Then
                File.Delete(stLinkName)
            End If

        Catch ex As Exception
            Throw New Exception("Could not delete startup file. " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the Windows Script Host shell object to write a .lnk file. Save overwrites any file of
    ''' the same name.
    ''' </summary>
    Private Sub CreateShortCut(ByVal TargetFolder As String, ByVal LnkName As String, ByVal Filename As String, ByVal Description As String)
        Dim objShortCut As IWshRuntimeLibrary.IWshShortcut
        Dim objShell As IWshRuntimeLibrary.IWshShell

        Try
            objShell = New IWshRuntimeLibrary.WshShellClass
            ' Adds a trailing backslash so that the concatenation below forms a valid path.
            If TargetFolder.EndsWith("\") = False Then
                TargetFolder += "\"
            End If

            objShortCut = objShell.CreateShortcut(TargetFolder & LnkName & ".lnk")
            With objShortCut
                .WindowStyle = 1 ' NORMAL WINDOW
                .TargetPath = Filename
                ' The working directory is the folder holding the link, not the folder of the
                ' target program.
                .WorkingDirectory = TargetFolder
                .Description = Description
                .Save()
            End With
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    'No lowdiskspace checks
    <DebuggerNonUserCode()>
    Public Sub DisableLowDiskSpaceChecks()
        ' A value of 1 for the NoLowDiskSpaceChecks policy under the current user suppresses the
        ' shell's low-disk-space warnings. SetValue creates the key if it is missing.
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", "NoLowDiskSpaceChecks", "1", Microsoft.Win32.RegistryValueKind.DWord)
        Catch exc As UnauthorizedAccessException
            myLogging.LogEvent("No permission to write DisableLowDiskSpaceChecks information into the registry. " & exc.Message(), EventLogEntryType.Warning)
        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)

        End Try
    End Sub

    Public Sub MediaPlayerHardwareAccelleration()

        ' All 17 video-setting values share one Try, so the first failure stops the remaining
        ' writes and leaves the earlier ones in place.
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DMX_Init", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DontUseFrameInterpolation", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DVDUsePowerMngmnt", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DVDUseSWDecoder", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DVDUseVMR", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DVDUseVMRFSCntrls", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DVDUseVMRFSMS", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "DVDUseVMROverlay", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "EnableDXVA_WMV", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "PerformanceSettings", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "UseFullScrMS", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "UseRGB", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "UseUseRendererPri", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "UseVMR", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "UseVMRMixingMode", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "UseVMROverlay", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\MediaPlayer\Preferences\VideoSettings", "UseYUV", "1", Microsoft.Win32.RegistryValueKind.DWord)

        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The meaning is inverted: True writes ScreenSaveActive "0", which turns the screen saver off.
    ''' The value is stored as a string, the form this key uses.
    ''' </summary>
    Public Sub DisableNormalScreenSaver(value As Boolean)
        Try
            If value = True Then
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Control Panel\Desktop", "ScreenSaveActive", "0", Microsoft.Win32.RegistryValueKind.String)
            Else
                My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Control Panel\Desktop", "ScreenSaveActive", "1", Microsoft.Win32.RegistryValueKind.String)
            End If
        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the wallpaper path and sets the desktop colour to black ("0 0 0" is red, green,
    ''' blue). Only the registry changes; nothing here tells the running shell to reload these
    ''' values.
    ''' </summary>
    Public Sub ChangeDesktopBackground()
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Control Panel\Desktop", "Wallpaper", "", Microsoft.Win32.RegistryValueKind.String)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Control Panel\Colors", "Background", "0 0 0", Microsoft.Win32.RegistryValueKind.String)
        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The meaning is inverted: True writes "Dont Show UI" = 0, so error-reporting dialogs are
    ''' allowed, and False writes 1 to suppress them.
    ''' </summary>
    Public Sub ErrorReporting(value As Boolean)
        Dim showUI As String
        If value = True Then
            showUI = "0"
        Else
            showUI = "1"
        End If
        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Windows\Windows Error Reporting", "Dont Show UI", showUI, Microsoft.Win32.RegistryValueKind.DWord)
        Catch exc As UnauthorizedAccessException
            myLogging.LogEvent("No permission to write ErrorReporting information into the registry. " & exc.Message(), EventLogEntryType.Warning)
        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)
        End Try

        Try
        Catch ex As Exception
            myLogging.LogEvent("Failed to write into registry: " & ex.Message(), EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sends SC_MONITORPOWER to the main form's window, whose default processing switches the
    ''' display. Errors are ignored, but an informational log entry is written first.
    ''' </summary>
    Public Sub TurnMonitorOn()
        On Error Resume Next
        myLogging.LogEvent("TurnMonitorOn", EventLogEntryType.Information)
        SendMessage(_mainformhandle, WM_SYSCOMMAND, SC_MONITORPOWER, MONITOR_ON)
    End Sub

    ''' <summary>
    ''' Same as TurnMonitorOn but with MONITOR_OFF, and without writing a log entry.
    ''' </summary>
    Public Sub TurnMonitorOff()
        On Error Resume Next
        SendMessage(_mainformhandle, WM_SYSCOMMAND, SC_MONITORPOWER, MONITOR_OFF)
    End Sub

End Class
#End If
