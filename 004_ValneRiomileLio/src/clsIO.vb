' Copies a remote file over the server connection in 32768-byte chunks, resolves the temporary
' folder, clears a playlist's temporary folder, and maps a remote path to its copy in a
' synchronized local folder. CopyFile pulls bytes through _server.GetFile and then applies the UTC
' timestamps from an IOFileInfo like the one FileInfo builds. DeletePlaylistFolder builds its path
' from TempFolder, and FileInCache checks the path that CachedFile returns. The class keeps no
' state of its own and reads shared objects such as myPlayer, myServer, myViewer and myLogging.
Option Strict On

Public Class clsIO

    Public Sub CopyFile(ByVal AssignmentType As MileLio.Server.AssignmentType, ByVal OverTCP As Boolean, ByVal RemoteFile As ValneRio.MileLio.IOFileInfo, ByVal LocalFilename As String, Optional ByVal CurrentFileNumber As Double = -1, Optional ByVal TotalFiles As Double = -1)
        Try
            ' The remote timestamps are read before the copy because they are applied only after
            ' the local file is fully written and closed.
            Dim cDateCreated As Date = RemoteFile.CreationTimeUTC
            Dim cDateLastAccessed As Date = RemoteFile.LastAccessTimeUTC
            Dim cDateLastModified As Date = RemoteFile.LastWriteTimeUTC
            Dim cAttribs As System.IO.FileAttributes = CType(RemoteFile.Attributes, System.IO.FileAttributes)

            Dim start As Integer = 0
            ' This is the length requested per GetFile call, not the file size.
            Dim totalsize As Integer = 32768
            ' HTTP paths and non-TCP calls return here, before any local file is created.
            If RemoteFile.FullName.ToUpper.StartsWith("HTTP://") Then
                Exit Sub
            End If
            If Not (OverTCP) Then Exit Sub

            Dim data As Byte()
            Dim crmsg As String
            ' The default of -1 means there is no batch counter; otherwise the message reads like
            ' "Copying file (tcpip mode) 3 of 10 ".
            If TotalFiles = -1 Then
                crmsg = "Copying file (tcpip mode) "
            Else
                crmsg = "Copying file (tcpip mode) " & CStr(CurrentFileNumber) & " of " & CStr(TotalFiles) & " "
            End If
            Select Case AssignmentType
                Case MileLio.Server.AssignmentType.Video
                    crmsg = "[Video] " & crmsg
                Case MileLio.Server.AssignmentType.Audio
                    crmsg = "[Audio] " & crmsg
            End Select

            myLogging.LogEvent(crmsg & RemoteFile.FullName & " to " & LocalFilename, EventLogEntryType.Information)

            ' FileMode.Create truncates any existing file at LocalFilename.
            Using f As New System.IO.FileStream(LocalFilename, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                Do
                    If _server Is Nothing Then Exit Sub
                    data = _server.GetFile(myServer._clientid, RemoteFile.FullName, start, totalsize)
                    ' The loop ends only when GetFile returns an empty array.
                    If data.Length = 0 Then
                        f.Write(data, 0, 0)
                    Else
                        f.Write(data, 0, data.Length)
                        ' The offset grows by the requested chunk size. If the server returns
                        ' 32768, 32768, 4464 and then 0 bytes, the requests start at 0, 32768,
                        ' 65536 and 98304.
                        start += totalsize
                    End If
                Loop Until data.Length = 0 Or myViewer.Stopping
            End Using
            ' A non-empty last chunk means the loop stopped on myViewer.Stopping. The partial file
            ' is then deleted and no timestamps are applied.
            If data.Length <> 0 Then
                System.IO.File.Delete(LocalFilename)
                Exit Sub
            End If
            System.IO.File.SetCreationTimeUtc(LocalFilename, cDateCreated)
            System.IO.File.SetLastAccessTimeUtc(LocalFilename, cDateLastAccessed)
            System.IO.File.SetLastWriteTimeUtc(LocalFilename, cDateLastModified)
            Dim oInfo As New System.IO.FileInfo(LocalFilename)
            ' The copy is left writable whatever attributes the remote file had.
            oInfo.IsReadOnly = False
            myLogging.LogDebug(crmsg & RemoteFile.FullName & " to " & LocalFilename & " done")
        Catch ex As System.Threading.ThreadAbortException
            myLogging.LogDebug("error in copyfile: " & ex.Message)
        Catch ex As Exception
            myLogging.LogDebug("error in copyfile: " & ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the player's TempFolder if set, then the "TempFolder" config setting, and otherwise the
    ''' user's Documents folder, which is also returned on any error.
    ''' </summary>
    Public ReadOnly Property TempFolder() As String
        Get
            Try
                If Not (myPlayer Is Nothing) AndAlso Not (myPlayer.Player Is Nothing) AndAlso Not (myPlayer.Player.TempFolder Is Nothing) Then
                    Dim ret As String = myPlayer.Player.TempFolder.ToString()
                    If ret <> "" Then Return ret
                End If
                If Not (myLogging Is Nothing) Then
                    ' Appending "" turns a Nothing setting into "", so a missing entry falls
                    ' through.
                    Dim ret As String = myLogging.GetConfigFileSetting(_configfile, "TempFolder") & ""
                    If ret <> "" Then Return ret
                End If
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Catch ex As Exception
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            End Try
        End Get
    End Property
    ''' <summary>
    ''' The debugger treats this method as non-user code.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub DeletePlaylistFolder(ByVal PlaylistID As Double)
        myLogging.LogDebug("DeletePlaylistFolder " & PlaylistID)
        Dim cPlaylistFolder As String = ""

        Try
            cPlaylistFolder = TempFolder & "\" & ccProgramCompany & "\" & PlaylistID
            Try
                ' A non-recursive delete works only on an empty folder. Its failure is ignored,
                ' and the file-by-file cleanup below handles a folder that still has content.
                If System.IO.Directory.Exists(cPlaylistFolder) Then
                    System.IO.Directory.Delete(cPlaylistFolder)
                End If
            Catch ex As Exception
            End Try

            If System.IO.Directory.Exists(cPlaylistFolder) Then
                'delete all files in folder (all files are copies)
                Dim di As New System.IO.DirectoryInfo(cPlaylistFolder)
                For Each fi As System.IO.FileInfo In di.GetFiles
                    ' Each file gets up to 10 attempts, 10 ms apart, and only the final failure is
                    ' logged.
                    For i As Integer = 1 To 10
                        Try
                            If System.IO.File.Exists(fi.FullName) Then
                                System.IO.File.Delete(fi.FullName)
                            End If
                            ' Leaves the retry loop once the delete succeeds or the file is
                            ' already gone.
                            Exit For
                        Catch ex As Exception
                            If i = 10 Then
                                myLogging.LogDebug("Failed to delete file " & fi.FullName & ": " & ex.Message)
                            Else
                                System.Threading.Thread.Sleep(10)
                            End If
                        End Try
                    Next
                Next

                'remove folder
                For i As Integer = 1 To 10
                    Try
                        If System.IO.Directory.Exists(cPlaylistFolder) Then
                            ' The recursive delete also removes any subfolders left behind.
                            System.IO.Directory.Delete(cPlaylistFolder, True)
                        End If
                        Exit For
                    Catch ex As Exception
                        If i = 10 Then
                            myLogging.LogDebug("Failed to delete playlist folder " & cPlaylistFolder & ": " & ex.Message)
                        Else
                            System.Threading.Thread.Sleep(10)
                        End If
                    End Try
                Next
            End If
            myLogging.LogDebug("DeletePlaylistFolder " & PlaylistID & " done.")
        Catch ex As Exception
            myLogging.LogEvent(ex.Message, EventLogEntryType.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns False when the path is not under the synchronized remote folder or on any error;
    ''' otherwise it reports whether the mapped local copy exists.
    ''' </summary>
    Public Function FileInCache(ByVal Filename As String) As Boolean
        Try
            Dim cacheFileName As String = CachedFile(Filename)
            If cacheFileName Is Nothing Then
                Return False
            Else
                Return IO.File.Exists(cacheFileName)
            End If
        Catch
            Return False
        End Try
    End Function
    Public Function CachedFile(ByVal filename As String) As String
        Try
            ' If myPlayer itself is Nothing, the exception is caught and the method returns
            ' Nothing.
            If Not (myPlayer.Player Is Nothing) Then

                Dim cRemoteFolder As String = myPlayer.Player.RemoteFolder
                Dim cLocalFolder As String = myPlayer.Player.LocalFolder
                Dim crtn As String = ""

                ' The prefix match ignores case. With remote "\\srv\media" and local "C:\cache",
                ' "\\srv\media\a\b.mp4" maps to "C:\cache\a\b.mp4". The remote folder must end at a
                ' separator ("\" or, under Mono, "/"), so "\\srv\media2\c.mp4" is not one of its files.
                If myPlayer.Player.FolderSynchronization AndAlso cRemoteFolder <> "" AndAlso filename.ToUpper.StartsWith(cRemoteFolder.ToUpper) AndAlso (cRemoteFolder.EndsWith("\") OrElse cRemoteFolder.EndsWith("/") OrElse filename.Length = cRemoteFolder.Length OrElse "\/".Contains(filename.Substring(cRemoteFolder.Length, 1))) Then
                    ' A trailing separator is added so the joined path has exactly one "\" between
                    ' the folder and the relative part.
                    If Not (cLocalFolder.EndsWith("\")) Then cLocalFolder = cLocalFolder & "\"
                    crtn = filename.Substring(Len(cRemoteFolder))
                    ' When the remote folder had no trailing "\", the remainder starts with one,
                    ' as in "\a\b.mp4". It is removed so the relative part joins cleanly after the
                    ' local folder's "\".
                    If crtn.StartsWith("\") Then crtn = crtn.Substring(1)
                    crtn = cLocalFolder & crtn
                    Return crtn
                End If
            End If
            ' Returns Nothing when there is no player, synchronization is off, or the path is
            ' outside the remote folder.
            Return Nothing
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the IOFileInfo for a local path; any error is logged as an event and rethrown as a
    ''' plain Exception.
    ''' </summary>
    Public Function FileInfo(ByVal filename As String) As ValneRio.MileLio.IOFileInfo
        Try
            Dim fi As New System.IO.FileInfo(filename)
            Dim oInfo As New ValneRio.MileLio.IOFileInfo
            oInfo.Name = fi.Name
            oInfo.FullName = fi.FullName
            oInfo.CreationTimeUTC = fi.CreationTimeUtc
            oInfo.LastAccessTimeUTC = fi.LastAccessTimeUtc
            oInfo.LastWriteTimeUTC = fi.LastWriteTimeUtc
            ' Attributes are stored as an Integer, which CopyFile casts back to FileAttributes.
            oInfo.Attributes = CInt(fi.Attributes)
            Return oInfo
        Catch ex As Exception
            myLogging.LogEvent("FileInfo: " & ex.Message, EventLogEntryType.Error)
            Throw New Exception(ex.Message)
        End Try
    End Function
End Class
