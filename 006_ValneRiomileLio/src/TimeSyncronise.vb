Imports System.Runtime.InteropServices

Public Module TimeSyncronise
#Region "Declarations"
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SYSTEMTIME
        Public wYear As UShort
        Public wMonth As UShort
        Public wDayOfWeek As UShort
        Public wDay As UShort
        Public wHour As UShort
        Public wMinute As UShort
        Public wSecond As UShort
        Public wMilliseconds As UShort
    End Structure
    Private Declare Function SetSystemTime Lib "kernel32" (ByRef lpSystemTime As SYSTEMTIME) As Int32
#End Region
    ''' <summary>
    ''' SetSystemTime takes UTC, so value must already be UTC. wDayOfWeek stays 0 because the
    ''' call ignores it. A zero return throws, like any other failure, and leaves the clock
    ''' unchanged.
    ''' </summary>
    Public Sub ServerSystemTime(ByVal value As DateTime)
        Dim st As SYSTEMTIME
        With st
            .wYear = value.Year
            .wMonth = value.Month
            .wDay = value.Day
            .wHour = value.Hour
            .wMinute = value.Minute
            .wSecond = value.Second
            .wMilliseconds = value.Millisecond
        End With
        If SetSystemTime(st) = 0 Then Throw New System.ComponentModel.Win32Exception(Marshal.GetLastWin32Error())
    End Sub
End Module
