' Runs a TV viewer around the capture control ltmmCapture. Start unlocks the multimedia kernel and
' then configures the control between EnterEdit and LeaveEdit. In that window it picks capture
' devices and inputs (built-in defaults first, then config-file overrides), tunes the scheduled
' channel and chooses a capture size. The Volume, TVInput and Channel properties pass through to
' the control and tuner, and the Channel setter snaps to the ascending channel map that the
' auto-scan handler builds. gClose is shared state: Stop and disposal set it so a running scan
' exits, and Stop also releases the devices and relocks the kernel through UnlockSupport.
Imports LTMMLib
Public Class PPTV

    Private Const SB_STATUS As Short = 1
    Private Const SB_CHANNEL As Short = 2
    Private Const SB_VIDEO As Short = 3
    Private Const SB_AUDIO As Short = 4

    Public Enum TVInputMode As Integer
        Antenna = 1
        Cable = 2
    End Enum
    ''' <summary>
    ''' Backing value for TVInput. It keeps the last value set even when no tuner exists.
    ''' </summary>
    Dim _tvinput As Integer

    Private Sub PPTV_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        ' Setting gClose lets an auto-scan loop, which keeps running through DoEvents, stop once
        ' the form is gone.
        gClose = True
    End Sub

    ''' <summary>
    ''' Channels found by auto-scan, stored in ascending order because the scan walks upward. Only
    ''' the first gchannelmapsize entries are valid.
    ''' </summary>
    Private gchannelmap() As Integer
    Public gchannelmapsize As Integer
    Public gClose As Boolean

    Public gszSettings As String

    Public Sub Start(value As clsLocalDatabase.Schedule)
        Dim oldTVFormat As Long
        Dim numConnections As Long

        gszSettings = "VBTVViewerSettings"

        ' Unlock the LMDS
        Dim clsUnlockSupport As UnlockSupport = New UnlockSupport
        Dim saPrivateKeys() As String

        ' An empty array makes the second Unlock2 pass do nothing, so only the base keys are used.
        ReDim saPrivateKeys(-1)
        ' An empty app ID makes Unlock fall back to its default ID, the same one Stop's Lock("")
        ' uses, so the two calls form a pair.
        clsUnlockSupport.Unlock("", saPrivateKeys)


        'Disable control events
        ltmmCapture.EnterEdit()


        'General property
        ltmmCapture.ShowDialogPreview = False
        ltmmCapture.PreviewSource = ltmmPreviewSource.ltmmPreviewSource_None
        ltmmCapture.AudioBufferSize = 0.125
        ltmmCapture.FrameRate = 30
        ltmmCapture.UseFrameRate = True
        ltmmCapture.Preview = True

        BuildDeviceMenu()
        BuildVideoInput()

        SelectTuner()

        gClose = False
        ' If the tuner rejects the scheduled channel, control jumps straight to ChannelSet and
        ' startup goes on.
        On Error GoTo ChannelSet
        If ltmmCapture.TVTuner IsNot Nothing Then
            ltmmCapture.TVTuner.SetChannel(CInt(value.TVChannel), -1, -1)
        End If
ChannelSet:
        ' GoTo -1 ends the error a jump here left active, which would otherwise pass every later
        ' error to the caller. From here on, every failing device call is skipped, so Start always
        ' reaches LeaveEdit and reenables control events.
        On Error GoTo -1
        On Error Resume Next
        DisplayChannel()


        'Video size, view and zoom
        ltmmCapture.CloseCaptioning = False


        ' The size mode is set before LeaveEdit, so the control applies it when events are
        ' re-enabled.
        ltmmCapture.VideoWindowSizeMode = ltmmSizeMode.ltmmSizeMode_FitToContainer ' Startup to full screen size


        ' Selection is -1 when no input is chosen, and in that case input 1 is forced.
        If ltmmCapture.VideoInputs.Selection = -1 Then
            ltmmCapture.VideoInputs.Selection = 1 'CVSID
        End If

        Dim sTemp As String
        ' Appending "" turns a missing setting into an empty string, so the checks below see ""
        ' rather than Nothing.
        sTemp = myLogging.GetConfigFileSetting(_configfile, "VideoDeviceIndex") & ""

        If sTemp <> "" Then
            If IsNumeric(sTemp) Then
                Dim vd As IltmmDevices
                vd = ltmmCapture.VideoDevices
                ' The config value is 1-based: "2" selects device index 1. CDbl then CInt lets a
                ' decimal such as "2.6" round to index 2.
                vd.Selection = CInt(CDbl(sTemp) - 1)
                myLogging.LogDebug("VideoDeviceIndex " & sTemp)
            End If
        End If

        ' BuildDeviceMenu deselects audio whenever audio devices exist, so this picks the first
        ' device unless the AudioDevicesIndex setting below overrides it.
        If ltmmCapture.AudioDevices.Selection = -1 Then
            ltmmCapture.AudioDevices.Selection = 0 'SoundMax Digital Audio
        End If

        Dim sTemp2 As String
        sTemp2 = ""
        sTemp2 = myLogging.GetConfigFileSetting(_configfile, "AudioDevicesIndex") & ""

        If sTemp2 <> "" Then
            If IsNumeric(sTemp2) Then
                Dim ad As IltmmDevices
                ad = ltmmCapture.AudioDevices
                ad.Selection = CInt(CDbl(sTemp2) - 1)
                myLogging.LogDebug("AudioDevicesIndex " & sTemp2)
            End If
        End If

        myLogging.LogDebug("Video devices selected " & CStr(ltmmCapture.VideoInputs.Selection))
        myLogging.LogDebug("Audio devices selected " & CStr(ltmmCapture.AudioDevices.Selection))

        Dim myVideoDevices As LTMMLib.IltmmDevices = Nothing
        Dim myAudioDevices As LTMMLib.IltmmDevices = Nothing

        myVideoDevices = ltmmCapture.VideoDevices
        myLogging.LogDebug("Video devices selected " & CStr(myVideoDevices.Selection))

        myAudioDevices = ltmmCapture.AudioDevices
        myLogging.LogDebug("Audio devices selected " & CStr(myAudioDevices.Selection))

        On Error Resume Next


        If Not (ltmmCapture.TVTuner Is Nothing) Then
            ' Assigning through the property rather than the field also sets the tuner input type
            ' and logs the change.
            Me.TVInput = TVInputMode.Antenna ' default input to 'Antenna'

            numConnections = ltmmCapture.TVTuner.NumInputConnections
            If numConnections <> 0 Then
                ' Input connection 0 is used whenever the tuner reports at least one connection.
                ltmmCapture.TVTuner.ConnectInput = 0 ' Try the 1st input
            End If


            oldTVFormat = ltmmCapture.TVTuner.TVFormat ' Try NTSC first


            numConnections = ltmmCapture.TVTuner.NumInputConnections
            If numConnections = 0 Then
                ' A tuner with no input connections only produces a message box, and Start carries
                ' on.
                MsgBox("No Input connections")

            Else
                ltmmCapture.TVTuner.ConnectInput = 0 ' Try the 1st input
            End If

            oldTVFormat = ltmmCapture.TVTuner.TVFormat ' Try NTSC first

        End If


        ' Try to set the default image size for playback
        SetDefaultSize()

        ' Enable control events, and update view
        ltmmCapture.LeaveEdit()

    End Sub

    Public Sub [Stop]()

        On Error Resume Next
        ' Setting gClose first makes any auto-scan loop exit on its next pass.
        gClose = True


        ' Setting both selections to -1 detaches the control from its capture devices.
        ltmmCapture.VideoDevices.Selection = -1
        ltmmCapture.AudioDevices.Selection = -1


        Dim clsUnlockSupport As UnlockSupport = New UnlockSupport
        Dim saPrivateKeys() As String

        ReDim saPrivateKeys(-1)
        ' Relocks the modules under the same default app ID that Start's Unlock("") used.
        clsUnlockSupport.Lock("")

    End Sub


    '
    ' Properties
    '

    Public Property Volume() As Integer
        Get
            Return ltmmCapture.Volume
        End Get
        Set(ByVal Value As Integer)
            ltmmCapture.Volume = Value
        End Set
    End Property

    Public Property TVInput() As TVInputMode
        Get
            ' No range check is made, so any stored integer is returned cast to the enum.
            Return CType(_tvinput, TVInputMode)
        End Get
        Set(ByVal Value As TVInputMode)
            ' The value is stored before the tuner check, so without a tuner the property still
            ' reads back what was set.
            _tvinput = CType(Value, Integer)

            If Not ltmmCapture.TVTuner Is Nothing Then
                Select Case Value
                    Case TVInputMode.Antenna
                        ' Both cases change input 0 only, the same input SelectTuner sets to
                        ' antenna.
                        ltmmCapture.TVTuner.SetInputType(0, LTMMLib.ltmmTVInputType.ltmmTVInputType_Antenna)
                        myLogging.LogEvent("TV input set to antenna", EventLogEntryType.Information)
                    Case TVInputMode.Cable
                        ltmmCapture.TVTuner.SetInputType(0, LTMMLib.ltmmTVInputType.ltmmTVInputType_Cable)
                        myLogging.LogEvent("TV input set to cable", EventLogEntryType.Information)

                End Select

            End If
        End Set
    End Property

    Public Property Channel() As Integer
        Get
            If Not ltmmCapture.TVTuner Is Nothing Then
                ' Returns 0 when there is no tuner.
                Return (ltmmCapture.TVTuner.Channel)
            End If
            Return 0
        End Get
        Set(ByVal Value As Integer)
            If Not ltmmCapture.TVTuner Is Nothing Then
                Dim nChannel As Integer, nChMin As Integer, nChMax As Integer

                ' Make sure this is a valid channel #
                nChannel = Value
                nChMin = ltmmCapture.TVTuner.ChannelMin
                nChMax = ltmmCapture.TVTuner.ChannelMax

                ' Out-of-range values go to the minimum, not the nearest bound. For example, with
                ' range 2 to 69, a request for 70 tunes 2.
                If (nChannel < nChMin) Or (nChannel > nChMax) Then
                    nChannel = nChMin
                End If

                ' Compare channel order to channel map

                If gchannelmapsize <> 0 Then
                    ' Use the user's ordering of channels
                    ' Find 1st channel in the channel map
                    ' >= to the first
                    ' Find the correct starting position
                    Dim j As Integer
                    ' Scans down from the top for the last map entry below the request. The entry
                    ' after it is the smallest channel at or above the request. With map {2,4,7}
                    ' and request 5, j stops at 1 (4 < 5) and moves to 2, giving 7.
                    j = gchannelmapsize - 1
                    While j >= 0
                        If gchannelmap(j) < nChannel Then
                            Exit While
                        End If
                        j = j - 1
                    End While
                    ' If even the top entry is below the request, the search wraps to the first
                    ' channel. With map {2,4,7}, request 8 gives 2. A request at or below every
                    ' entry leaves j at -1, which becomes 0.
                    If j = gchannelmapsize - 1 Then
                        j = 0
                    Else
                        j = j + 1
                    End If

                    nChannel = gchannelmap(j)
                End If

                ' tune to the next channel
                ltmmCapture.TVTuner.SetChannel(nChannel, -1, -1)
                myLogging.LogEvent("TV channel set to " & nChannel, EventLogEntryType.Information)
            End If
        End Set
    End Property

    '
    ' Private methods
    '

    Private Sub PPTV_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
        End If


    End Sub


    Sub SelectTuner()
        ' see if there is a TVTuner
        Dim vi As Integer
        ' Find returns -1 when no input has that name. Otherwise that input replaces the input 0
        ' that BuildVideoInput selected.
        vi = ltmmCapture.VideoInputs.Find("Video Tuner") ' If there is a Video Tuner, should be 'Video Tuner'
        If vi <> -1 Then
            On Error Resume Next
            ltmmCapture.VideoInputs.Selection = vi ' try the 'Video Tuner' input
        End If

        ' Select the antenna as the input source
        If Not (ltmmCapture.TVTuner Is Nothing) Then
            ' The tuner object is checked after the input change, since selecting the tuner input
            ' is what can make it available.
            ltmmCapture.TVTuner.SetInputType(0, LTMMLib.ltmmTVInputType.ltmmTVInputType_Antenna) ' Use Antenna
        End If
    End Sub


    Sub BuildVideoInput()

        Dim n As Short
        n = CShort(ltmmCapture.VideoInputs.Count)
        Dim i As Integer
        Dim strName As String
        If n > 0 Then
            strName = DirectCast(ltmmCapture.VideoInputs.Item(0), LTMMLib.IltmmCaptureInput).Name
            ' When any video inputs exist, input 0 is selected as the starting point that
            ' SelectTuner may override.
            ltmmCapture.VideoInputs.Selection = 0
            For i = 1 To n - 1
                strName = DirectCast(ltmmCapture.VideoInputs.Item(i), LTMMLib.IltmmCaptureInput).Name
            Next i
        End If

    End Sub

    Sub BuildDeviceMenu()

        Dim nCount As Short
        Dim nDevice As Short, szName As String, szDevice As String


        ' If video device count zero
        ' then don't show First device name
        nCount = CShort(ltmmCapture.VideoDevices.Count)

        If nCount > 0 Then

            ' What video device is currently selected are we initializing?

            szName = DirectCast(ltmmCapture.VideoDevices.Item(0), LTMMLib.IltmmDevice).FriendlyName

            ' Deselect all managed video devices
            ltmmCapture.VideoDevices.Selection = -1

            For nDevice = 0 To nCount - 1
                ' We compare the Names here... this way if you add other
                ' devices (like Direct X) we won't jumble up the names
                ' ltmmDevices returns ALL devices, in the order they 
                ' exist in the registry.
                szDevice = DirectCast(ltmmCapture.VideoDevices.Item(nDevice), LTMMLib.IltmmDevice).FriendlyName
                If szName = szDevice Then
                    On Error Resume Next
                    ' Selection holds one index, so with several devices sharing item 0's name,
                    ' the last match stays selected.
                    ltmmCapture.VideoDevices.Selection = nDevice
                End If
            Next nDevice
        End If

        'OK, Now do the Audio
        nCount = CShort(ltmmCapture.AudioDevices.Count)

        If nCount > 0 Then
            szName = DirectCast(ltmmCapture.AudioDevices.Item(0), LTMMLib.IltmmDevice).FriendlyName

            ' Deselect all managed audio devices
            ltmmCapture.AudioDevices.Selection = -1
        End If
    End Sub

    Public Sub mnSetupAutoScan_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        If Not (ltmmCapture.TVTuner Is Nothing) Then


            Dim nChannel As Integer
            Dim nChMin As Integer
            Dim nChMax As Integer

            ' Get the current channel

            nChMin = ltmmCapture.TVTuner.ChannelMin
            nChMax = ltmmCapture.TVTuner.ChannelMax

            nChannel = ltmmCapture.TVTuner.Channel

            ' (Size of nCfgChanMap Could be smaller)
            ReDim Preserve gchannelmap(nChMax - nChMin + 1)

            ' AutoTune all the channels
            gchannelmapsize = 0

            ' An error part way through jumps to ScanDone and keeps the channels found so far.
            On Error GoTo ScanDone


            Dim nRetChannel As Integer
            Dim i As Integer
            Dim szTemp As String
            For nChannel = nChMin To nChMax

                ' Stop or disposal, seen through DoEvents, makes the handler leave at once without
                ' storing results or retuning.
                If gClose Then
                    Exit Sub
                End If

                nRetChannel = 0

                nRetChannel = ltmmCapture.TVTuner.AutoTune(nChannel)

                ' A nonzero AutoTune result counts as a found channel, and it is appended in
                ' ascending order.
                If nRetChannel <> 0 Then
                    gchannelmap(gchannelmapsize) = nChannel
                    gchannelmapsize += 1
                End If

                ' Prevent Stack Overflow while autotuning with the app busy
                System.Windows.Forms.Application.DoEvents()

            Next

ScanDone:
            ' Saves the tuner's auto-tune results once the loop ends or fails.
            ltmmCapture.TVTuner.StoreAutoTune()

            For i = 0 To gchannelmapsize - 1
                szTemp = "ChannelMap" & i
                'Lets not interact with toolbar
            Next i

            ' Set to the 1st autotuned channel
            If gchannelmapsize <> 0 Then
                On Error Resume Next
                ' Retunes to the lowest channel found, which is also where the Channel setter
                ' wraps to.
                ltmmCapture.TVTuner.SetChannel(gchannelmap(0), -1, -1)
            End If
        End If

    End Sub

    Private Sub DisplayChannel()
        Dim nChannel As Integer
        Dim pszChannel As String

        ' Get the current channel
        If Not (ltmmCapture.TVTuner Is Nothing) Then
            ' Reads the current channel only when a tuner exists.
            nChannel = ltmmCapture.TVTuner.Channel

            ' Format the Channel number
            pszChannel = "Channel " & nChannel
            'Lets not interact with toolbar
        End If
    End Sub


    Private Function AddVideoCompressor(ByVal remove As Boolean) As Boolean
        Dim cc As IltmmCompressors
        cc = ltmmCapture.VideoCompressors

        ' Returns False only when the control has no compressor collection. A compressor that is
        ' not found still returns True.
        If cc Is Nothing Then
            Return False
        Else
            Dim i As Integer

            If remove Then
                ' With remove set, the selection is cleared and the search is skipped.
                cc.Selection = -1
                Return True
            End If

            i = cc.Find("@device:sw:{33D9A760-90C8-11D0-BD43-00A0C911CE86}\LEAD MCMP/MJPEG Codec (2.0)")
            ' The selection changes only when Find locates that exact moniker.
            If i <> -1 Then
                cc.Selection = i
            End If
        End If


        Return True
    End Function


    Private Function AddAudioCompressor(ByVal remove As Boolean) As Boolean
        Dim cc As IltmmCompressors
        cc = ltmmCapture.AudioCompressors

        If cc Is Nothing Then
            Return False
        Else
            Dim i As Integer

            If remove Then
                ' Same contract as AddVideoCompressor, applied to the audio compressor collection.
                cc.Selection = -1
                Return True
            End If

            i = cc.Find("@device:sw:{33D9A761-90C8-11D0-BD43-00A0C911CE86}\LEAD Vorbis Encoder")
            If i <> -1 Then
                cc.Selection = i
            End If
        End If


        Return True
    End Function

    Private Sub SetDefaultSize()

        Try

            Dim cs As IltmmCaptureSizes
            Dim i As Double
            Dim nSelect As Long

            cs = ltmmCapture.VideoCaptureSizes
            For i = 0 To cs.Count - 1
                ' Logs each offered size as "index width height" so the available sizes can be
                ' checked in the event log.
                myLogging.LogEvent(i & " " & DirectCast(cs.Item(CInt(i)), LTMMLib.IltmmCaptureSize).Width & " " & DirectCast(cs.Item(CInt(i)), LTMMLib.IltmmCaptureSize).Height, EventLogEntryType.Information)
            Next i


            cs = ltmmCapture.VideoCaptureSizes
            If Not cs Is Nothing Then
                ' Find returns a negative index when no size exactly matches ScreenXmax by
                ' ScreenYmax, and then the current size is kept.
                nSelect = cs.Find(ScreenXmax, ScreenYmax)
                If nSelect >= 0 Then
                    myLogging.LogEvent("Sizes set to " & nSelect, EventLogEntryType.Information)
                    cs.Selection = CInt(nSelect)
                End If
            End If


        Catch myException As Exception

            ' Any failure, such as a missing size collection, is logged as information rather than
            ' thrown, so Start still reaches LeaveEdit.
            myLogging.LogEvent(myException.Message, EventLogEntryType.Information)
        End Try
    End Sub

    Function MyCStr(ByVal val_Renamed As Double) As String

        ' Rounds to two decimals through a Short. For example, 3.14159 becomes 314 and then 3.14.
        ' CShort uses banker's rounding, so 0.125 gives 12.5, which rounds to 12, giving 0.12.
        ' Values whose hundredfold exceeds the Short range, roughly above 327.67, throw
        ' OverflowException.
        val_Renamed = CShort(val_Renamed * 100) / 100

        MyCStr = CStr(val_Renamed)

    End Function

End Class


Public Class UnlockSupport

    ''' <summary>
    ''' These are the standard Win32 resource IDs for the arrow and wait cursors, for use with
    ''' LoadCursor.
    ''' </summary>
    Public Const IDC_ARROW As Short = 32512
    Public Const IDC_WAIT As Short = 32514


    '
    ' Private constants
    '
    Private Const SZ_DEFAULTAPPID As String = "LEADTOOLS Multimedia Application"


    Public Const LTMM_SERIAL_NUMBER As String = "YOUR-LEADTOOLS-SERIAL-NUMBER"

    Public DummyKeys() As String


    '
    ' Constructors
    '
    Public Sub New()
        MyBase.New()
    End Sub


    Declare Function SetCursor Lib "user32" (ByVal hCursor As Integer) As Integer
    Declare Function LoadCursor Lib "user32" Alias "LoadCursorA" (ByVal hInstance As Integer, ByVal lpCursorName As Integer) As Integer


    '
    ' Public methods
    '

    Public Function GetBaseKeys() As String()
        Dim saKeys(0) As String

        ' These keys (LTMM_SERIAL_NUMBER) need to be delivered by Leadtools in order to Unlock the usage. 
        saKeys(0) = LTMM_SERIAL_NUMBER
        ' Returns a one-element array holding the serial-number constant, which becomes the first
        ' set of keys Unlock applies.
        GetBaseKeys = saKeys
    End Function

    Public Sub Unlock(ByVal pszAppID As String, ByVal ppszExtraKeys As String())

        ' An empty app ID falls back to the default ID.
        If pszAppID.Length() = 0 Then
            pszAppID = SZ_DEFAULTAPPID
        End If

        Dim pKernel As New LMDSKernelLib2.LMDSKernel2Class()

        Try
            ' Base keys are applied first, then any extra keys. Any exception is swallowed, so
            ' Unlock never throws to its caller.
            Unlock2(pKernel, pszAppID, GetBaseKeys())
            Unlock2(pKernel, pszAppID, ppszExtraKeys)
        Catch
        End Try
    End Sub

    Public Sub Unlock2(ByVal pKernel As LMDSKernelLib2.LMDSKernel2Class, ByVal pszAppID As String, ByVal ppszKeys As String())


        On Error Resume Next
        Dim i As Integer

        ' An empty array makes the loop do nothing, and empty keys are skipped.
        For i = 0 To ppszKeys.Length - 1
            Dim pszKey As String = ppszKeys(i)
            If pszKey.Length() > 0 Then

                ' With On Error Resume Next, a rejected key does not stop the remaining keys from
                ' being tried.
                pKernel.UnlockModule(pszKey, LMDSKernelLib2.LMDSKERNEL_F_IMAGE_FORMATS.LMDSKERNEL_F_FILEFORMAT_READ_WRITE, pszAppID)
            End If
        Next i

    End Sub

    Public Sub Lock(ByVal pszAppID As String)

        If pszAppID.Length() = 0 Then
            pszAppID = SZ_DEFAULTAPPID
        End If

        Try
            Dim pKernel As New LMDSKernelLib2.LMDSKernel2Class

            ' Locks the same module flags that Unlock2 unlocks, under the given or default app ID.
            ' Errors are ignored.
            pKernel.LockModules(pszAppID, LMDSKernelLib2.LMDSKERNEL_F_IMAGE_FORMATS.LMDSKERNEL_F_FILEFORMAT_READ_WRITE)
        Catch
        End Try
    End Sub

End Class
