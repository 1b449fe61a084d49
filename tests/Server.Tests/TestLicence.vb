''' <summary>
''' The licence state that clsLicense would fill at the server's start, given by a test to its own
''' in-process Server, in memory only (no licence code, row, setting or file), so that players connect.
''' Also compiled into Player.Tests and Scheduler.Tests.
''' </summary>
Friend Module TestLicence
    Public Sub License(ByVal instance As ValneRio.MileLio.Server, ByVal endDate As Date, ByVal players As Double)
        Dim names() As String = {"_IsLicensed", "_EndDate", "_MaxSchedulers", "_MaxPlayers"}
        Dim values() As Object = {True, endDate, 10.0, players}
        For i As Integer = 0 To names.Length - 1
            GetType(ValneRio.MileLio.Server).GetField(names(i), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(instance, values(i))
        Next
    End Sub
End Module
