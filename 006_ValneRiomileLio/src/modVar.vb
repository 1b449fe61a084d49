''' <summary>
''' Process-wide settings shared by all forms.
''' </summary>
Friend Module modVar
    ''' <summary>
    ''' Declared without New, so this stays Nothing until something assigns a SortedList to it, and
    ''' any member access before that throws NullReferenceException.
    ''' </summary>
    Public _TelevisionChannels As SortedList
    Public _ToolStripMenuItemSize As Integer = 3
    Public _ToolStripMenuItemPlayerSize As Integer = 3

    '------------------------------------------------------------------------------
    ' Assignment settings
    Public _AssignmentInterval As Janus.Windows.TimeLine.TimeLineInterval = Janus.Windows.TimeLine.TimeLineInterval.Day
    ''' <summary>
    ''' Used together with _AssignmentInterval, so the defaults pair a Day interval with a size of
    ''' 100, and changing one may need the other to be checked.
    ''' </summary>
    Public _AssignmentIntervalSize As Integer = 100
    Public _AssignmentVideoIncluded As Boolean = True
    Public _AssignmentAudioIncluded As Boolean = True
    Public _AssignmentTickersIncluded As Boolean = True
    Public _AssignmentVideoSignalIncluded As Boolean = True
    ''' <summary>
    ''' The properties only wrap the underscore fields, which are public too. Direct assignment
    ''' bypasses them, and no setter validates its value.
    ''' </summary>
    Public Property AssignmentInterval() As Janus.Windows.TimeLine.TimeLineInterval
        Get
            Return _AssignmentInterval
        End Get
        Set(ByVal Value As Janus.Windows.TimeLine.TimeLineInterval)
            _AssignmentInterval = Value
        End Set
    End Property
    Public Property AssignmentIntervalSize() As Integer
        Get
            Return _AssignmentIntervalSize
        End Get
        Set(ByVal Value As Integer)
            _AssignmentIntervalSize = Value
        End Set
    End Property
    Public Property AssignmentVideoIncluded() As Boolean
        Get
            Return _AssignmentVideoIncluded
        End Get
        Set(ByVal Value As Boolean)
            _AssignmentVideoIncluded = Value
        End Set
    End Property
    Public Property AssignmentAudioIncluded() As Boolean
        Get
            Return _AssignmentAudioIncluded
        End Get
        Set(ByVal Value As Boolean)
            _AssignmentAudioIncluded = Value
        End Set
    End Property
    Public Property AssignmentTickersIncluded() As Boolean
        Get
            Return _AssignmentTickersIncluded
        End Get
        Set(ByVal Value As Boolean)
            _AssignmentTickersIncluded = Value
        End Set
    End Property
    ''' <summary>
    ''' This property reads and writes _AssignmentVideoSignalIncluded even though its own name is
    ''' spelled differently, so a text search for one name will not find the other.
    ''' </summary>
    Public Property AssignmentVideoSiganlIncluded() As Boolean
        Get
            Return _AssignmentVideoSignalIncluded
        End Get
        Set(ByVal Value As Boolean)
            _AssignmentVideoSignalIncluded = Value
        End Set
    End Property
    '------------------------------------------------------------------------------

    Public _PlayerSendThumbnailsEnabled As Boolean = True
    Public _PlayerSendThumbnailsInterval As Double = 10
    ''' <summary>
    ''' All three player timings are Double with no unit stated here; the defaults keep the alive
    ''' interval (5) below the dead-after value (10).
    ''' </summary>
    Public _PlayerDeadAfter As Double = 10
    Public _PlayerSendAliveInterval As Double = 5

    ''' <summary>
    ''' No initializer is given, so this starts at the enum's zero value.
    ''' </summary>
    Public _FTPUpload As ServerOptions.enumArchiveAction
    ''' <summary>
    ''' These strings start as Nothing, not as empty strings, until they are assigned.
    ''' </summary>
    Public _FTPServer As String
    Public _FTPFolder As String
    Public _FTPUsername As String
    Public _FTPPassword As String
    ''' <summary>
    ''' Guid is a value type, so this field is never Nothing and cannot be tested against Nothing to
    ''' tell whether it was set.
    ''' </summary>
    Public _clientid As Guid

    Public _DefaultAllocationPeriod As ServerOptions.enumDefaultAllocationPeriod = ServerOptions.enumDefaultAllocationPeriod.OneWeek

    ' Warnings
    Public _ShowWarningPlayerModified As Boolean = True
    ''' <summary>
    ''' Each warning flag defaults to True.
    ''' </summary>
    Public _ShowWarningPlaylistModified As Boolean = True
    Public _ShowWarningTickerModified As Boolean = True

End Module
