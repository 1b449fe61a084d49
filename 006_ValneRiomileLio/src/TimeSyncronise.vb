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
    ''' call ignores it. A zero return or an exception leaves the clock unchanged without
    ''' notice.
    ''' </summary>
    Public Sub ServerSystemTime(ByVal value As DateTime)
        Try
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
            SetSystemTime(st)
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
End Module
