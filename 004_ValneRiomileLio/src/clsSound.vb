''' <summary>
''' Master mute and volume through the wave-out mixer, for Windows versions before Vista, where the
''' media controls have no volume of their own.
''' </summary>
Public Class clsSound

    Private Declare Function waveOutSetVolume Lib "winmm.dll" (ByVal hwo As IntPtr, ByVal dwVolume As UInteger) As Integer

    Private _mute As Boolean = False
    Private _volume As Double = 100

    Public Sub SetSound(ByVal Mute As Boolean)
        _mute = Mute
        Apply()
    End Sub

    ''' <summary>
    ''' Volume from 0 to 100.
    ''' </summary>
    Public Sub SetVolume(ByVal Volume As Double)
        _volume = Math.Max(0, Math.Min(100, Volume))
        Apply()
    End Sub

    ''' <summary>
    ''' Both channels get the same level: the left one in the low word, the right one in the high
    ''' word, each 0 to &amp;HFFFF. Muted means level 0; the volume is kept for unmuting.
    ''' </summary>
    Private Sub Apply()
        Dim level As UInteger = 0
        If Not _mute Then level = CUInt(_volume * &HFFFF / 100)
        waveOutSetVolume(IntPtr.Zero, (level << 16) Or level)
    End Sub

End Class
