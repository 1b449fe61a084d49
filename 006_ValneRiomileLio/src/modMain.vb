Friend Module modMain
    Public Sub Main()
        Dim MainForm As New frmMain()
        System.Windows.Forms.Application.Run(MainForm)
    End Sub

    ''' <summary>
    ''' Doubles single quotes for use inside a SQL string literal, so it's becomes it''s.
    ''' </summary>
    Public Function QuoteSafe(ByVal s As String) As String
        'quotesafe used t make query compatible with SQL server.
        Try
            s = Replace(s, "'", "''")
            QuoteSafe = s
        Catch ex As Exception

        End Try
    End Function

End Module
