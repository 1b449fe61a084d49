' Logs any unhandled Windows Forms thread exception and asks Hoster to restart the application,
' guarded by the _RestartAfterExceptionInitialized flag; a helper builds an Abort/Retry/Ignore
' message from an exception's message, type and stack trace.
Imports System.Windows.Forms

Friend Class ThreadExceptionHandler

  'The parameters of this method are defined by the declaration 
  'of the ThreadExceptionEventHandler delegate.
  Public Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)

    Try
      If Not myLogging Is Nothing Then
        myLogging.LogEvent("ThreadExceptionHandler: " & e.Exception.ToString, EventLogEntryType.Error)
      End If
      ' The flag is set before Restart is called, so once it is set, later exceptions reaching
      ' this handler are only logged.
      If Not _RestartAfterExceptionInitialized Then
        _RestartAfterExceptionInitialized = True
        Dim oHoster As New Hoster
        oHoster.Restart()
      End If
    Catch
      ' If logging or the restart threw, logging is tried again, and the Finally still attempts a
      ' restart unless the flag was already set, for example when Restart itself threw.
      Try
        If Not myLogging Is Nothing Then
          myLogging.LogEvent("ThreadExceptionHandler: " & e.Exception.ToString, EventLogEntryType.Error)
        End If
      Finally
        If Not _RestartAfterExceptionInitialized Then
          _RestartAfterExceptionInitialized = True
          Dim oHoster As New Hoster
          oHoster.Restart()
        End If
      End Try
    End Try

  End Sub

  'Creates an error message and displays it. If 
  'the application shouldn't continue, closes 
  'the application.
  Private Function ShowThreadExceptionDialog(ByVal ex As Exception) As DialogResult

    Dim errorMessage As String = "Unhandled Exception:" & vbNewLine & vbNewLine & ex.Message & vbNewLine & vbNewLine & ex.GetType.ToString & vbNewLine & vbNewLine & "Stack Trace:" & vbNewLine & ex.StackTrace

    ShowThreadExceptionDialog = MessageBox.Show(errorMessage, "Application Error", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)

  End Function

End Class
