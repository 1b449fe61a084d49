Imports System
Imports System.Threading
Imports System.Collections.ArrayList
Imports System.IO
Imports ValneRio.MileLio.modProductInfo

''' <summary>
''' Launches the player kernel after first applying any pending upgrade and setting PowerPoint slide
''' show options. main waits a random 1 to 2 seconds and logs progress through WriteToEventLog. It
''' then looks for files or subfolders in a per-user Upgrade folder, whose path it builds from the
''' modProductInfo values. When that folder has content, SynchronizeFolder walks the tree
''' recursively, creating missing target folders and calling SynchronizeFiles for each level;
''' SynchronizeFiles hands each new or changed file to SynchronizeFile, which moves it over the copy
''' next to the executable. Each stage has its own Try block, so a failed upgrade or registry write
''' is logged and the kernel is still started.
''' </summary>
Module Main

    Public Sub main(ByVal sArgs() As String)

        Dim sFileName As String
        Dim sSourceFolder As String
        Dim sTargetFolder As String
        Dim sUpgradeFolder As String

        ' Randomize seeds Rnd from the system timer, and Rnd returns a value in [0, 1), so the
        ' sleep lasts 1000 to 1999 ms; for example, an Rnd of 0.25 gives Int(250) + 1000 = 1250
        ' ms.
        Randomize()
        Threading.Thread.Sleep(Int(1000 * Rnd()) + 1000)

        Try
            Dim prcThisProcess As Process = Process.GetCurrentProcess()
            Dim prc As Process
            For Each prc In Process.GetProcesses
                If prcThisProcess.Id <> prc.Id Then
                    Try
                    Catch ex As Exception
                        'Ignore errors.
                    End Try
                End If
            Next
        Catch ex As Exception
            'Ignore errors
        End Try

        ' These are set before any Try so that the error messages in the later Catch blocks can
        ' concatenate sFileName even when a step fails early.
        sSourceFolder = ""
        sTargetFolder = ""
        sFileName = ""
        Try
            WriteToEventLog("Starting " & modProductInfo.ccProgramName,
                            modProductInfo.ccProgramName,
                            EventLogEntryType.Information,
                            modProductInfo.ccEventLogName)
        Catch ex As Exception
            'Ignore errors
        End Try

        Try
            WriteToEventLog("Checking for updates...",
                            modProductInfo.ccProgramName,
                            EventLogEntryType.Information,
                            modProductInfo.ccEventLogName)

            'First copy new files before firing up the client.
            sTargetFolder = System.Reflection.Assembly.GetExecutingAssembly().Location
            ' The target is the folder that holds the running executable, which is where upgrade
            ' files are moved and where PlayerKernel.EXE is looked up.
            sTargetFolder = System.IO.Path.GetDirectoryName(sTargetFolder)
            ' The trailing backslash is required because SynchronizeFolder and SynchronizeFiles
            ' build paths by plain concatenation, such as TargetFolder & Info.Name; the check
            ' avoids doubling it when the directory is a drive root.
            If Not sTargetFolder.EndsWith("\") Then
                sTargetFolder = sTargetFolder & "\"
            End If

            ' Builds ApplicationData\ValneRio\mileLio Enterprise Edition\mileLio Player\Upgrade
            ' from the modProductInfo values, and skips the group level when
            ' ccProgramFullGroupName is empty.
            sUpgradeFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & modProductInfo.ccProgramCompany
            If modProductInfo.ccProgramFullGroupName <> "" Then
                sUpgradeFolder = sUpgradeFolder & "\" & modProductInfo.ccProgramFullGroupName
            End If
            sUpgradeFolder = sUpgradeFolder & "\" & modProductInfo.ccProgramName
            sUpgradeFolder = sUpgradeFolder & "\Upgrade"
            ' The folder is created so that it exists on every run, even when nothing has been
            ' staged; the test below then only depends on whether the folder is empty.
            If Not Directory.Exists(sUpgradeFolder) Then
                Directory.CreateDirectory(sUpgradeFolder)
            End If
            If Not sUpgradeFolder.EndsWith("\") Then
                sUpgradeFolder = sUpgradeFolder & "\"
            End If

            ' Any file or subfolder triggers synchronisation. SynchronizeFile moves files rather
            ' than copying them, so applied files leave this folder, but subfolders stay behind
            ' and make the sync run again on later starts.
            If Directory.Exists(sUpgradeFolder) AndAlso (Directory.GetDirectories(sUpgradeFolder).Length > 0 Or Directory.GetFiles(sUpgradeFolder).Length > 0) Then
                WriteToEventLog("Updates found...",
                            modProductInfo.ccProgramName,
                            EventLogEntryType.Information,
                            modProductInfo.ccEventLogName)
                ' Anything thrown by the sync lands in the Catch below, where it is logged as an
                ' error, and it does not stop the registry step or the kernel launch.
                SynchronizeFolder(sUpgradeFolder, sTargetFolder)
            End If

        Catch ex As Exception
            WriteToEventLog("Error while copying new version: " & ex.Message,
                            modProductInfo.ccProgramName,
                            EventLogEntryType.Error,
                            modProductInfo.ccEventLogName)
        End Try

        Try
            ' Writes SSEndOnBlankSlide = 0 under each of the five PowerPoint Options version keys,
            ' and the string "0" is stored as a DWord. Registry.SetValue creates missing keys, so
            ' the write does not depend on which versions are present.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\9.0\PowerPoint\Options", "SSEndOnBlankSlide", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\10.0\PowerPoint\Options", "SSEndOnBlankSlide", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\PowerPoint\Options", "SSEndOnBlankSlide", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\12.0\PowerPoint\Options", "SSEndOnBlankSlide", "0", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\PowerPoint\Options", "SSEndOnBlankSlide", "0", Microsoft.Win32.RegistryValueKind.DWord)

            ' The same five keys get SlideShowUseDirect3D = 1. All ten writes share one Try, so a
            ' single failing write skips every write after it.
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\9.0\PowerPoint\Options", "SlideShowUseDirect3D", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\10.0\PowerPoint\Options", "SlideShowUseDirect3D", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\11.0\PowerPoint\Options", "SlideShowUseDirect3D", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\12.0\PowerPoint\Options", "SlideShowUseDirect3D", "1", Microsoft.Win32.RegistryValueKind.DWord)
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\14.0\PowerPoint\Options", "SlideShowUseDirect3D", "1", Microsoft.Win32.RegistryValueKind.DWord)


        Catch ex As Exception
            WriteToEventLog("Error while setting registry information: " & ex.Message,
                            modProductInfo.ccProgramName,
                            EventLogEntryType.Error,
                            modProductInfo.ccEventLogName)
        End Try


        Try
            WriteToEventLog("Starting player kernel.",
                            modProductInfo.ccProgramName,
                            EventLogEntryType.Information,
                            modProductInfo.ccEventLogName)

            sFileName = System.Reflection.Assembly.GetExecutingAssembly().Location
            ' The kernel must sit beside this executable under the fixed name PlayerKernel.EXE.
            sFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFileName), "PlayerKernel.EXE")
            If File.Exists(sFileName) Then
                'Start new process.
                If sArgs.Length = 0 Then
                    Process.Start(sFileName)
                Else
                    Process.Start(sFileName, sArgs(0))
                End If
                ' Returns as soon as the kernel is started, without waiting for it, so this
                ' process ends while the kernel keeps running.
                Exit Sub
            Else
                ' A missing kernel is raised as an exception so that it goes through the same
                ' logging and message box as a failed Process.Start.
                Throw New System.Exception("Could not locate and start file " & sFileName & ".")
            End If
        Catch exp1 As Exception
            Try
                WriteToEventLog("Could not locate and start file " & sFileName & ". " & exp1.Message,
                                modProductInfo.ccProgramName,
                                EventLogEntryType.Error,
                                modProductInfo.ccEventLogName)
                MsgBox("Could not locate and start file " & sFileName & ".")
            Catch exp2 As Exception
                ' If the first report's logging or message box throws, the report is tried once
                ' more, this time with the second exception's message.
                WriteToEventLog("Could not locate and start file " & sFileName & ". " & exp2.Message,
                                modProductInfo.ccProgramName,
                                EventLogEntryType.Error,
                                modProductInfo.ccEventLogName)
                MsgBox("Could not locate and start file " & sFileName & ".")
            End Try

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors one folder level of SourceFolder into TargetFolder and recurses into each subfolder.
    ''' On every call SourceFolder and TargetFolder stay the roots, and SubFolderName carries the
    ''' relative path, e.g. "" then "Data" then "Data\Img". Both roots must end with a backslash for
    ''' the concatenated paths to be valid.
    ''' </summary>
    Private Sub SynchronizeFolder(ByVal SourceFolder As String, ByVal TargetFolder As String, Optional ByVal SubFolderName As String = "")
        Dim Objects As ArrayList = New ArrayList
        Dim Info As DirectoryInfo
        Dim Source As DirectoryInfo
        Dim SourceFolder2 As String
        Dim TargetFolder2 As String
        Dim Target As DirectoryInfo
        Dim i As Integer

        Try
            If SubFolderName = "" Then
                SourceFolder2 = SourceFolder
                TargetFolder2 = TargetFolder
            Else
                SourceFolder2 = SourceFolder & SubFolderName
                TargetFolder2 = TargetFolder & SubFolderName
            End If
            Source = New DirectoryInfo(SourceFolder2)

            'New folder?
            If Not Directory.Exists(TargetFolder2) Then
                Directory.CreateDirectory(TargetFolder2)
                ' A newly created target folder takes the creation time of its source folder.
                Directory.SetCreationTimeUtc(TargetFolder2, Source.CreationTimeUtc)
            End If

            'Synchronize files
            SynchronizeFiles(Source, TargetFolder, SubFolderName)

            'Collect existing folders on target
            Target = New DirectoryInfo(TargetFolder2)
            ' Target subfolders are recorded by full path so that they can be crossed off as
            ' matching source folders are found.
            For Each Info In Target.GetDirectories
                Objects.Add(Info.FullName)
            Next

            'Check for new folders or folders to be synchronised
            For Each Info In Source.GetDirectories
                ' At the root, TargetFolder2 already ends in a backslash, so "C:\App\" & "Data"
                ' matches the FullName "C:\App\Data". Deeper levels have no trailing backslash,
                ' which is why the "\" is added in the Else branch.
                If SubFolderName = "" Then
                    If Objects.Contains(TargetFolder2 & Info.Name) Then Objects.Remove(TargetFolder2 & Info.Name)
                    ' The recursion passes the roots again, together with the accumulated relative
                    ' name, rather than the child's full path.
                    SynchronizeFolder(SourceFolder, TargetFolder, Info.Name)
                Else
                    If Objects.Contains(TargetFolder2 & "\" & Info.Name) Then Objects.Remove(TargetFolder2 & "\" & Info.Name)
                    SynchronizeFolder(SourceFolder, TargetFolder, SubFolderName & "\" & Info.Name)
                End If
            Next

            'Obsolete folders
            If Objects.Count > 0 Then
                For i = 0 To Objects.Count - 1
                    'Folder is not in the list anymore.
                Next
            End If
        Catch ex As Exception
            ' Each recursion level that the failure passes through sends it to LogDebug and then
            ' rethrows it as a new Exception carrying only the message, until it reaches main.
            LogDebug("Upgrade error: " & ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Brings the files of one source folder into the matching target folder. A file is moved
    ''' across when it is missing on the target or when its UTC last-write time differs in either
    ''' direction, not only when the target is older. Failures on single files are swallowed, so one
    ''' locked file does not stop the others.
    ''' </summary>
    Private Sub SynchronizeFiles(ByVal SourceInfo As DirectoryInfo, ByVal TargetFolder As String, ByVal SubFolderName As String)
        Dim Objects As ArrayList
        Dim Target As DirectoryInfo
        Dim Info As FileInfo
        Dim i As Integer
        Dim FileName As String
        Dim TargetFolder2 As String

        Try
            Objects = New ArrayList

            If SubFolderName = "" Then
                TargetFolder2 = TargetFolder
            Else
                TargetFolder2 = TargetFolder & SubFolderName
            End If

            Target = New DirectoryInfo(TargetFolder2)

            'Collect existing files on target
            For Each Info In Target.GetFiles
                ' Existing target files are recorded by full path, the same form as FileName
                ' below, so that Contains and Remove can match them.
                Objects.Add(Info.FullName)
            Next

            'Check for new files or files to be synchronised
            For Each Info In SourceInfo.GetFiles
                If SubFolderName = "" Then
                    ' At the root, TargetFolder ends in a backslash; below the root, SubFolderName
                    ' has none at either end, so the separator is inserted, e.g. "C:\App\" &
                    ' "Data" & "\" & "a.dll".
                    FileName = TargetFolder & Info.Name
                Else
                    FileName = TargetFolder & SubFolderName & "\" & Info.Name
                End If
                If Objects.Contains(FileName) Then Objects.Remove(FileName)
                If Not File.Exists(FileName) Then
                    'New file
                    Try
                        SynchronizeFile(Info, FileName)
                    Catch ex As Exception
                        'Ingore error.
                    End Try
                Else
                    ' Equal timestamps mean the file counts as current and is left in the upgrade
                    ' folder, which keeps that folder non-empty for the next start.
                    If DateTime.Compare(Info.LastWriteTimeUtc, File.GetLastWriteTimeUtc(FileName)) <> 0 Then
                        'existing older file.
                        Try
                            SynchronizeFile(Info, FileName)
                        Catch ex As Exception
                            'Ingore error.
                        End Try
                    End If
                End If
            Next

            'Obsolete files
            If Objects.Count > 0 Then
                For i = 0 To Objects.Count - 1
                    'File not in the list object
                Next
            End If
        Catch ex As Exception
            ' The failure goes up to SynchronizeFolder, which logs it and passes it on.
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces ClientFileName with the upgrade file. The target is deleted first because File.Move
    ''' fails when the destination exists, and the move then takes the file out of the upgrade
    ''' folder. If the move fails after the delete, the target file is gone.
    ''' </summary>
    Private Sub SynchronizeFile(ByVal f As FileInfo, ByVal ClientFileName As String)

        Try
            If File.Exists(ClientFileName) Then File.Delete(ClientFileName)
            File.Move(f.FullName, ClientFileName)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

End Module
