''' <summary>
''' Prepares ticker text for display. OneLineText turns line breaks into spaces. GetFixedTickerText
''' replaces placeholders of the form ={VAR NOW format}= with the current time in that format.
''' GetDatabaseTickerText reads one field from every row of an OLE DB table and joins the values
''' with a caller-given separator. Failures take different paths: GetFixedTickerText returns its
''' input unchanged, while GetDatabaseTickerText rethrows with the ticker name attached.
''' </summary>
Friend Module modTicker

    ''' <summary>
    ''' The CR-LF pair is replaced before lone LF and CR, so one Windows line break becomes one
    ''' space rather than two; Nothing is returned as Nothing.
    ''' </summary>
    Public Function OneLineText(ByVal s As String) As String
        On Error Resume Next
        Dim tmps As String

        If s IsNot Nothing Then
            tmps = s.Replace(vbCrLf, " ")
            tmps = tmps.Replace(vbLf, " ")
            tmps = tmps.Replace(vbCr, " ")
            s = tmps
        End If
        Return s

    End Function

    Public Function GetFixedTickerText(ByVal s As String) As String
        ' handle tickers containing variable texts
        Try
            ' Example: "Time: ={VAR NOW HH:mm}= ok" splits on = into "Time: ", "{VAR NOW HH:mm}"
            ' and " ok"; the middle piece becomes the current time, such as "14:05".
            If s.Contains("={VAR ") Then
                Dim t() As String = s.Split("="c)
                Dim isVar(t.GetUpperBound(0)) As Boolean
                Dim tmps As String
                For I As Double = t.GetLowerBound(0) To t.GetUpperBound(0)
                    If t(I).StartsWith("{VAR ") Then
                        ' InStr is 1-based, so u is the length up to and including the brace. If
                        ' there is no brace, u is 0, v is empty, indexing w(1) throws, and the
                        ' catch returns the text unchanged.
                        Dim u As Double = InStr(t(I), "}")
                        If u >= 0 Then
                            Dim v As String = t(I).Substring(0, CInt(u))
                            Dim w() As String = v.Split(" "c)
                            ' Format words after the third are rejoined with spaces: "{VAR NOW dd
                            ' MMM}" gives w(2) = "dd MMM}", and the closing brace is removed
                            ' below.
                            For J As Double = w.GetLowerBound(0) + 3 To w.GetUpperBound(0)
                                w(2) += " " & w(J)
                            Next
                            ' Only the NOW variable is expanded; other {VAR ...} pieces stay as
                            ' they are and keep their = delimiters.
                            If w(0) = "{VAR" AndAlso w(1) = "NOW" Then
                                w(2) = w(2).Substring(0, w(2).Length - 1)
                                Dim tmp As String = Now.ToString(w(2))
                                t(I) = t(I).Replace(v, tmp)
                                isVar(I) = True
                            End If
                        End If
                    End If
                Next
                ' Pieces are joined with =, except around expanded placeholders, so only their
                ' = delimiters disappear.
                For I As Double = t.GetLowerBound(0) To t.GetUpperBound(0)
                    If I > t.GetLowerBound(0) AndAlso Not isVar(I) AndAlso Not isVar(I - 1) Then tmps &= "="
                    tmps &= t(I)
                Next
                Return tmps
            End If
            Return s

        Catch ex As Exception
            'chances are that it's not a SmartText
            Return s
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when the connection string, table name or field name is empty or Nothing (&amp;
    ''' "" turns Nothing into ""); otherwise it reads the whole table named by dataobject.
    ''' </summary>
    Public Function GetDatabaseTickerText(ByVal Name As String, _
    ByVal database As String, _
    ByVal dataobject As String, _
    ByVal datafield As String, _
    ByVal recordseparator As String)
        Dim dt As DataTable
        Dim oda As System.Data.OleDb.OleDbDataAdapter
        Dim Cmd As System.Data.OleDb.OleDbCommand
        Dim Conn As System.Data.OleDb.OleDbConnection

        dt = New DataTable

        Try
            If database & "" = "" Then
                Return ""
            End If
            If dataobject & "" = "" Then
                Return ""
            End If
            If datafield & "" = "" Then
                Return ""
            End If
            GetDatabaseTickerText = ""
            Conn = New System.Data.OleDb.OleDbConnection(database)
            Conn.Open()

            Cmd = New System.Data.OleDb.OleDbCommand()
            Cmd.CommandType = CommandType.TableDirect           'When the CommandType is StoredProcedure, the CommandText property should be set to the name of the stored procedure
            Cmd.CommandText = dataobject                        'When the CommandType is set to TableDirect, the CommandText should be set to the name of the table or tables to be accessed
            Cmd.Connection = Conn                               'Other possibilities: CommandType.StoredProcedure, CommandType.Text

            oda = New System.Data.OleDb.OleDbDataAdapter(Cmd)
            oda.Fill(dt)
            dt.TableName = dataobject
            Conn.Close()

            For Each dtrow As DataRow In dt.Rows
                ' An empty result so far means the next value is added without a separator, so
                ' values "", "B" give "B"; values "A", "B" with " | " give "A | B".
                If GetDatabaseTickerText = "" Then
                    GetDatabaseTickerText = dtrow.Item(datafield) & ""
                Else
                    GetDatabaseTickerText = GetDatabaseTickerText & recordseparator & dtrow.Item(datafield) & ""
                End If
            Next
            Return GetDatabaseTickerText

        Catch ex As Exception
            ' The original error text is kept in the message, prefixed with the ticker name, so
            ' the caller can tell which ticker failed.
            Throw New System.Exception("Problem while reading text of ticker " & Name & ". " & ex.Message)
        Finally
            ' Each object is disposed in its own Try so that one failing Dispose does not skip the
            ' others; the connection is closed here if Fill threw while it was open.
            Try
                If Not dt Is Nothing Then dt.Dispose()
            Catch ex As Exception
            End Try
            Try
                If Not Cmd Is Nothing Then Cmd.Dispose()
            Catch ex As Exception
            End Try
            Try
                If Not oda Is Nothing Then oda.Dispose()
            Catch ex As Exception
            End Try
            Try
                If Not Conn Is Nothing Then
                    If Conn.State = ConnectionState.Open Then Conn.Close()
                    Conn.Dispose()
                End If
            Catch ex As Exception
            End Try
        End Try
    End Function
End Module
