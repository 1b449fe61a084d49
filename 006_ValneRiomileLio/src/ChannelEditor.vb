''' <summary>
''' Edits the names of the television channels: one row per channel number from MinimumChannel
''' to MaximumChannel, returned keyed by CStr(channel), as frmMain saves them
''' ("Television channel N"). Set the range before Channels.
''' </summary>
Public Class ChannelEditor
    Inherits KeyValueGridEditor

    Public MinimumChannel As Short
    Public MaximumChannel As Short

    Public Sub New()
        MyBase.New("Television channels", "Channel", "Name")
    End Sub

    Public Property Channels() As Collection
        Get
            Return ReadRows()
        End Get
        Set(ByVal value As Collection)
            Dim numbers As New ArrayList
            For ch As Integer = MinimumChannel To MaximumChannel
                numbers.Add(CStr(ch))
            Next
            FillRows(numbers, value)
        End Set
    End Property
End Class
