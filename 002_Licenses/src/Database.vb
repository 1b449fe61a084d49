''' <summary>
''' Reads data from an OLE DB source and returns it as a named DataTable, opening a new connection
''' for each call. One function reads a whole table directly and the other runs a SQL text command.
''' Both follow the same sequence: open the connection, build the command, fill a new table through
''' an adapter, name it and close the connection. The Finally block then releases the table, adapter
''' and connection, each inside its own empty Try, so a failure in one release does not stop the
''' others. Any error is rethrown as a plain Exception carrying only the original message.
''' </summary>
Module Database

    Public Function GetDataTableDirect(ByVal connectionstring As String, ByVal tablename As String) As Data.DataTable
        Dim ad As OleDb.OleDbDataAdapter
        Dim cmd As OleDb.OleDbCommand
        Dim conn As New OleDb.OleDbConnection(connectionstring)
        Dim dt As DataTable
        Try
            conn.Open()
            dt = New DataTable
            cmd = New OleDb.OleDbCommand
            ' TableDirect makes the provider treat CommandText as a table name rather than a
            ' query, so tablename must name a table that exists in the source.
            cmd.CommandType = CommandType.TableDirect
            cmd.CommandText = tablename
            cmd.Connection = conn
            ad = New OleDb.OleDbDataAdapter(cmd)
            ad.Fill(dt)
            dt.TableName = tablename
            conn.Close()
            Return dt
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            Try
                If Not dt Is Nothing Then dt.Dispose()
            Catch
            End Try
            Try
                If Not ad Is Nothing Then ad.Dispose()
            Catch
            End Try
            Try
                If Not conn Is Nothing Then
                    If conn.State = ConnectionState.Open Then conn.Close()
                    conn.Dispose()
                End If
            Catch
            End Try
        End Try
    End Function
    Public Function GetDataText(ByVal connectionstring As String, ByVal tablename As String, ByVal text As String) As Data.DataTable
        Dim ad As OleDb.OleDbDataAdapter
        Dim cmd As OleDb.OleDbCommand
        Dim conn As New OleDb.OleDbConnection(connectionstring)
        Dim dt As DataTable
        Try
            conn.Open()
            dt = New DataTable
            cmd = New OleDb.OleDbCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = text
            cmd.Connection = conn
            ad = New OleDb.OleDbDataAdapter(cmd)
            ad.Fill(dt)
            ' Here tablename only labels the result; the rows come from text, which is sent to the
            ' provider exactly as given.
            dt.TableName = tablename
            conn.Close()
            Return dt
        Catch ex As Exception
            Throw New Exception(ex.Message)
        Finally
            Try
                If Not dt Is Nothing Then dt.Dispose()
            Catch
            End Try
            Try
                If Not ad Is Nothing Then ad.Dispose()
            Catch
            End Try
            Try
                If Not conn Is Nothing Then
                    ' The State check lets the connection be closed even when an exception skipped
                    ' the Close inside the Try block.
                    If conn.State = ConnectionState.Open Then conn.Close()
                    conn.Dispose()
                End If
            Catch
            End Try
        End Try
    End Function

End Module
