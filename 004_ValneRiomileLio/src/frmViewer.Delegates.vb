' Brings each playlist item of a schedule to a local file and tells the parent scheduler which
' items are ready, so a layer can start before the whole batch is done. StartThread walks
' PlaylistItems in order and reads the shared Schedule, AssignmentType and CopyLocal fields,
' filling in each item's LocalFilename, Present and LastModified. The first ready item goes to
' StartPlaylistFirstFileReady and every later one to StartPlaylistFileReady, and
' Parent.Downloading is cleared when the pass ends. The file also declares the viewer's callback
' delegate types and a module that sets the Windows clock through kernel32.
#Region "Imports"

Imports System.Drawing.Printing
Imports System.IO
Imports System.Threading
Imports System.Reflection
Imports ValneRio.mileLio.clsLocalDatabase.Schedule
Imports ValneRio.mileLio.Server
Imports ValneRio.mileLio.Interop
Imports System.Runtime.InteropServices

#End Region

Partial Public Class frmViewer
    Inherits System.Windows.Forms.Form

    Partial Public Class clsScheduler

        Partial Public Class CopyFilesThread

            ''' <summary>
            ''' Worker body of the copy thread. Parent.Downloading is cleared in the Finally however
            ''' the loop ends, including an early Exit Sub or a swallowed exception.
            ''' </summary>
            Public Sub StartThread()

                Try

                    ' FirstFile makes sure exactly one item per pass goes to
                    ' StartPlaylistFirstFileReady. DownloadCount and DownloadErrrors only feed the
                    ' summary log line.
                    Dim FirstFile As Boolean = False
                    Dim DownloadCount As Integer = 0
                    Dim DownloadErrrors As Integer = 0
                    Dim BatchProcessMessageLogged As Boolean = False

                    ' With CopyLocal set, missing files are fetched from the local cache or the
                    ' server. Otherwise existing local files are only checked and announced.
                    If CopyLocal Then

                        ' PlaylistItems is indexed from 1, and the same index i is used later to
                        ' reach the matching item in the viewer's layer.
                        For i As Integer = 1 To PlaylistItems.Count

                            ' Stopping the viewer or losing the server connection ends the pass at
                            ' once, without the summary log. The Finally still clears Downloading.
                            If myViewer.Stopping Then
                                Exit Sub
                            End If

                            If myServer.Connected = False Then Exit Sub

                            Dim PlaylistItem As clsLocalDatabase.PlaylistItemDetail = PlaylistItems.Item(i)

                            Try

                                ' A missing local name is built from the playlist ID plus the
                                ' remote file's extension, so the copy keeps the same file type.
                                If PlaylistItem.LocalFilename Is Nothing Then PlaylistItem.LocalFilename = PlaylistItem.NewFilename(Schedule.PlaylistID, System.IO.Path.GetExtension(PlaylistItem.RemoteFilename))

                                ' Present is refreshed from disk. Items already on disk skip the
                                ' whole copy block and are announced further down.
                                PlaylistItem.Present = System.IO.File.Exists(PlaylistItem.LocalFilename)
                                If PlaylistItem.Present = False Then

                                    ' The batch start message is logged once, just before the
                                    ' first file that actually has to be fetched.
                                    If BatchProcessMessageLogged = False Then
                                        Select Case AssignmentType
                                            Case Server.AssignmentType.ePlaylistVideo
                                                myLogging.LogEvent("[Video] Starting file download batch.", EventLogEntryType.Information)
                                            Case Server.AssignmentType.ePlaylistAudio
                                                myLogging.LogEvent("[Audio] Starting file download batch.", EventLogEntryType.Information)
                                        End Select
                                        BatchProcessMessageLogged = True
                                    End If

                                    Dim ClientFileInfo As ValneRio.MileLio.IOFileInfo

                                    ' A cached copy is preferred over the server, and its
                                    ' creation, access and write times are applied to the new
                                    ' local file.
                                    If myIO.FileInCache(PlaylistItem.RemoteFilename) Then

                                        ClientFileInfo = myIO.FileInfo(myIO.CachedFile(PlaylistItem.RemoteFilename))

                                        File.Copy(myIO.CachedFile(PlaylistItem.RemoteFilename), PlaylistItem.LocalFilename)
                                        File.SetCreationTimeUtc(PlaylistItem.LocalFilename, ClientFileInfo.CreationTimeUTC)
                                        File.SetLastAccessTimeUtc(PlaylistItem.LocalFilename, ClientFileInfo.LastAccessTimeUTC)
                                        File.SetLastWriteTimeUtc(PlaylistItem.LocalFilename, ClientFileInfo.LastWriteTimeUTC)

                                        ' This offsets the increment made after the copy, so files
                                        ' taken from the cache are not counted as completed
                                        ' downloads. For example, one cached file and one server
                                        ' file give a count of 1.
                                        DownloadCount -= 1

                                    Else

                                        Try
                                            ' File details come from the server for this client,
                                            ' and myIO.CopyFile writes them to LocalFilename. The
                                            ' index and total are passed along with them.
                                            ClientFileInfo = _server.FileInfo(myServer._clientid, PlaylistItem.RemoteFilename)
                                            myIO.CopyFile(AssignmentType, CopyLocal, ClientFileInfo, PlaylistItem.LocalFilename, i, PlaylistItems.Count)

                                            Try
                                                ' Only image items are shrunk after download. Any
                                                ' error while resizing is ignored, so the downloaded
                                                ' file is kept as it is.
                                                If PlaylistItem.PlayerType = clsLocalDatabase.PlaylistItemDetail.ePlayerType.Image Then
                                                    Dim _PlaylistItemDetail As New clsLocalDatabase.PlaylistItemDetail
                                                    _PlaylistItemDetail.RemoteFilename = PlaylistItem.RemoteFilename
                                                    If _PlaylistItemDetail.PlayerType = clsLocalDatabase.PlaylistItemDetail.ePlayerType.Image Then
                                                        MininizeImageSize(PlaylistItem.LocalFilename)
                                                    End If
                                                End If
                                            Catch
                                            End Try

                                        Catch ex As Net.Sockets.SocketException
                                            ' A socket failure skips the resize and is passed
                                            ' on to the item handler, which logs it and counts
                                            ' it as an error.
                                            Throw
                                        End Try

                                    End If

                                    ' Presence is checked again after the copy. LastModified takes
                                    ' the write time of the source file, not the time of the local
                                    ' copy.
                                    PlaylistItem.Present = System.IO.File.Exists(PlaylistItem.LocalFilename)
                                    If PlaylistItem.Present Then PlaylistItem.LastModified = ClientFileInfo.LastWriteTimeUTC

                                    If PlaylistItem.RemoteFilename.ToUpper.StartsWith("HTTP://") Then
                                        PlaylistItem.Present = True
                                    End If

                                    ' The result is copied into the viewer's active layer item at
                                    ' the same position i. This relies on that layer's list having
                                    ' the same order as PlaylistItems, and it is skipped if the
                                    ' viewer, layer or list is missing.
                                    Select Case AssignmentType
                                        Case Server.AssignmentType.ePlaylistVideo
                                            If Not myViewer Is Nothing Then
                                                If Not myViewer.VideoLayer Is Nothing Then
                                                    If Not myViewer.VideoLayer.PlaylistItems Is Nothing Then
                                                        Dim _PlaylistItem As clsLocalDatabase.PlaylistItemDetail = myViewer.VideoLayer.PlaylistItems.item(i)
                                                        _PlaylistItem.Present = PlaylistItem.Present
                                                        _PlaylistItem.LastModified = PlaylistItem.LastModified
                                                    End If
                                                End If
                                            End If
                                        Case Server.AssignmentType.ePlaylistAudio

                                            If Not myViewer Is Nothing Then
                                                If Not myViewer.AudioLayer Is Nothing Then
                                                    If Not myViewer.AudioLayer.PlaylistItems Is Nothing Then
                                                        Dim _PlaylistItem As clsLocalDatabase.PlaylistItemDetail = myViewer.AudioLayer.PlaylistItems.item(i)
                                                        _PlaylistItem.Present = PlaylistItem.Present
                                                        _PlaylistItem.LastModified = PlaylistItem.LastModified
                                                    End If
                                                End If
                                            End If

                                    End Select

                                    ' Counted for every item that reached this point, whether or
                                    ' not the file ended up present.
                                    DownloadCount += 1

                                    ' A file still missing after the copy leaves the Try without
                                    ' being announced, so the layer never receives it, and the
                                    ' loop moves on to the next item.
                                    If PlaylistItem.Present = False Then
                                        Exit Try
                                    Else

                                        If FirstFile = False Then
                                            Parent.StartPlaylistFirstFileReady(AssignmentType, Schedule, PlaylistItem)
                                            FirstFile = True
                                        Else
                                            Parent.StartPlaylistFileReady(AssignmentType, Schedule, PlaylistItem)
                                        End If

                                        ' Continue For skips the announcement below, which is
                                        ' meant only for files that were already present.
                                        Continue For

                                    End If

                                End If

                                ' Reached only when the file was already on disk at the start of
                                ' this item.
                                If FirstFile = False Then
                                    'required to trigger layer start
                                    Parent.StartPlaylistFirstFileReady(AssignmentType, Schedule, PlaylistItem)
                                    FirstFile = True
                                Else
                                    Parent.StartPlaylistFileReady(AssignmentType, Schedule, PlaylistItem)
                                End If

                            Catch _e As ThreadAbortException
                                DownloadErrrors += 1
                            Catch ex As Exception
                                Select Case AssignmentType
                                    Case Server.AssignmentType.ePlaylistVideo
                                        myLogging.LogEvent("[Video] File download batch error: " & Replace(ex.Message, vbNewLine, "") & " on file " & PlaylistItem.RemoteFilename & ".", EventLogEntryType.Error)
                                    Case Server.AssignmentType.ePlaylistAudio
                                        myLogging.LogEvent("[Audio] File download batch error: " & Replace(ex.Message, vbNewLine, "") & " on file " & PlaylistItem.RemoteFilename & ".", EventLogEntryType.Error)
                                End Select
                                DownloadErrrors += 1
                            End Try

                        Next

                        ' The summary is written only when something was downloaded or failed.
                        ' Items that were already present do not count toward it.
                        If DownloadCount > 0 Or DownloadErrrors > 0 Then

                            Dim StrMsg As String

                            Select Case AssignmentType
                                Case Server.AssignmentType.ePlaylistVideo
                                    StrMsg = "[Video] "
                                Case Server.AssignmentType.ePlaylistAudio
                                    StrMsg = "[Audio] "
                            End Select

                            StrMsg &= "File download batch completed. Completed: "
                            ' Picks singular or plural wording. For example, a count of 1 gives "1
                            ' file." and a count of 0 gives "0 files.".
                            If DownloadCount = 1 Then
                                StrMsg &= CStr(DownloadCount) & " file. "
                            Else
                                StrMsg &= CStr(DownloadCount) & " files. "
                            End If
                            StrMsg &= "Errors: "
                            If DownloadErrrors = 1 Then
                                StrMsg &= CStr(DownloadErrrors) & " file. "
                            Else
                                StrMsg &= CStr(DownloadErrrors) & " files. "
                            End If
                            myLogging.LogEvent(StrMsg, EventLogEntryType.Information)

                        End If

                    Else

                        ' Without CopyLocal nothing is fetched. Each item must already exist at
                        ' its local path.
                        Dim PlaylistItem As clsLocalDatabase.PlaylistItemDetail

                        For i As Integer = 1 To PlaylistItems.Count

                            PlaylistItem = PlaylistItems.Item(i)

                            If PlaylistItem.LocalFilename Is Nothing Then PlaylistItem.LocalFilename = PlaylistItem.NewFilename(Schedule.PlaylistID, System.IO.Path.GetExtension(PlaylistItem.RemoteFilename))

                            ' Present items are counted and announced in order, with the first one
                            ' triggering the layer start. Missing items are logged as errors and
                            ' never announced.
                            PlaylistItem.Present = System.IO.File.Exists(PlaylistItem.LocalFilename)
                            If PlaylistItem.Present Then

                                DownloadCount += 1

                                If FirstFile = False Then
                                    'required to trigger layer start
                                    Parent.StartPlaylistFirstFileReady(AssignmentType, Schedule, PlaylistItem)
                                    FirstFile = True
                                Else
                                    Parent.StartPlaylistFileReady(AssignmentType, Schedule, PlaylistItem)
                                End If

                            Else

                                Select Case AssignmentType
                                    Case Server.AssignmentType.ePlaylistVideo
                                        myLogging.LogEvent("[Video] File " & PlaylistItem.RemoteFilename & " does not exist.", EventLogEntryType.Error)
                                    Case Server.AssignmentType.ePlaylistAudio
                                        myLogging.LogEvent("[Audio] File " & PlaylistItem.RemoteFilename & " does not exist.", EventLogEntryType.Error)
                                End Select

                                DownloadErrrors += 1

                            End If

                        Next

                        ' Same summary format as the copy branch, but here Completed counts files
                        ' found on disk.
                        If DownloadCount > 0 Or DownloadErrrors > 0 Then

                            Dim StrMsg As String

                            Select Case AssignmentType
                                Case Server.AssignmentType.ePlaylistVideo
                                    StrMsg = "[Video] "
                                Case Server.AssignmentType.ePlaylistAudio
                                    StrMsg = "[Audio] "
                            End Select

                            StrMsg &= "File download batch completed. Completed: "
                            If DownloadCount = 1 Then
                                StrMsg &= CStr(DownloadCount) & " file. "
                            Else
                                StrMsg &= CStr(DownloadCount) & " files. "
                            End If
                            StrMsg &= "Errors: "
                            If DownloadErrrors = 1 Then
                                StrMsg &= CStr(DownloadErrrors) & " file. "
                            Else
                                StrMsg &= CStr(DownloadErrrors) & " files. "
                            End If
                            myLogging.LogEvent(StrMsg, EventLogEntryType.Information)

                        End If

                    End If

                    'log playlist contents
                    For i As Integer = 1 To PlaylistItems.Count
                        ' After either branch, each item's sequence, names, cache flag, player
                        ' type and presence are written to the debug log.
                        Dim PlaylistItemDetail As clsLocalDatabase.PlaylistItemDetail = PlaylistItems(i)
                        myLogging.LogDebug(PlaylistItemDetail.Sequence & " " & PlaylistItemDetail.RemoteFilename & " " & PlaylistItemDetail.LocalFilename & " " & PlaylistItemDetail.Cached & " " & PlaylistItemDetail.PlayerType & " " & PlaylistItemDetail.Present)
                    Next

                Catch ex As Exception
                Finally
                    ' Runs on every exit path, so the scheduler can start another copy pass even
                    ' after a failure or an early stop.
                    Parent.Downloading = False
                End Try

            End Sub

        End Class

    End Class

    ''' <summary>
    ''' Callback signatures used by the viewer form. The image callbacks pick their target by a Byte
    ''' id, and the animation callback carries a WPF Duration.
    ''' </summary>
    Public Delegate Sub ImageAnimationCallback(ByVal id As Byte, ByVal from As Double, ByVal [to] As Double, ByVal duration As System.Windows.Duration)
    Public Delegate Sub DialogResultDel(ByVal value As DialogResult)
    Public Delegate Sub ImageClearCallback()
    Public Delegate Sub ImageOpacityCallback(ByVal id As Byte, ByVal value As Double)
    Public Delegate Sub ImageUpdateCallback(ByVal id As Byte, ByVal remotefilename As String, ByVal localfilename As String, ByVal animation As Server.PlaylistImageAnimation, ByVal animationspeed As Server.PlaylistImageAnimationSpeed)
    Public Delegate Sub MMSStartDel(ByVal value As clsLocalDatabase.Schedule)
    Public Delegate Sub StartPlaylistDel(ByVal _AssignmentType As Server.AssignmentType, ByVal Schedule As clsLocalDatabase.Schedule)
    Public Delegate Sub StartPowerPointDel()
    Public Delegate Sub StopDel()
    Public Delegate Sub StopPowerPointDel()

End Class

Public Module TimeSyncronise

    ''' <summary>
    ''' Win32 SetSystemTime returns zero on failure. SetLastError:=True keeps the error code
    ''' available to Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("kernel32", SetLastError:=True)> Private Function SetSystemTime(ByRef lpSystemTime As SYSTEMTIME) As Integer
    End Function

    ''' <summary>
    ''' Mirrors the Win32 SYSTEMTIME layout: eight 16-bit fields in this exact order, passed by
    ''' reference. Reordering the fields would corrupt the time that is set.
    ''' </summary>
    Private Structure SYSTEMTIME
        Public wYear As UInt16
        Public wMonth As UInt16
        Public wDayOfWeek As UInt16
        Public wDay As UInt16
        Public wHour As UInt16
        Public wMinute As UInt16
        Public wSecond As UInt16
        Public wMilliseconds As UInt16
    End Structure

    ''' <summary>
    ''' Sets the machine clock from a server-supplied time. SetSystemTime reads its fields as UTC,
    ''' so value is applied without any time-zone conversion.
    ''' </summary>
    Public Sub ServerSystemTime(ByVal value As DateTime)

        Try

            ' wDayOfWeek is left at its default, and only the date and time-of-day fields are
            ' filled in.
            Dim _SYSTEMTIME As New SYSTEMTIME

            ' Each DateTime component fits in UInt16 (years 1 to 9999, milliseconds 0 to 999), so
            ' the narrowing assignments cannot overflow.
            _SYSTEMTIME.wYear = value.Year
            _SYSTEMTIME.wMonth = value.Month
            _SYSTEMTIME.wDay = value.Day

            _SYSTEMTIME.wHour = value.Hour
            _SYSTEMTIME.wMinute = value.Minute
            _SYSTEMTIME.wSecond = value.Second
            _SYSTEMTIME.wMilliseconds = value.Millisecond

            ' A zero result is turned into a Win32Exception built from the last error code. Its
            ' message then ends up in the event log below.
            If SetSystemTime(_SYSTEMTIME) = 0 Then
                Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
            End If

            myLogging.LogDebug("New time " & value.ToString & " set")

        Catch ex As Exception
            myLogging.LogEvent("Failed to set new system time. " & ex.Message, EventLogEntryType.Error)
        End Try

    End Sub

End Module
