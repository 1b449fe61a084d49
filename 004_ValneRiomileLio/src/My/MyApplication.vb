' Runs at application startup. For each of several Office version numbers, it removes the current
' user's PowerPoint Resiliency\DisabledItems and Resiliency\DocumentRecovery registry subtrees. It
' then checks that PowerPoint and the Shockwave Flash control can each be created through COM. If
' either check fails, it shows one combined error and ends the process. Deletion failures are only
' logged and never stop startup, and unhandled exceptions later on are kept from closing the
' application.
Imports Microsoft.Win32
Namespace My
Partial Class MyApplication
    ''' <summary>
    ''' Opens the parent and then the child read-only just to confirm that both exist, closing each
    ''' handle, before reopening the parent writable. If either key is missing, nothing is deleted
    ''' or logged, and any exception such as access denied is caught and logged here.
    ''' </summary>
    Private Sub DeletePowerPointDisabledSettings(ByVal version As String)
        Try
            Dim res = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency")
            If (Not res Is Nothing) Then
                res.Close()
                res = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency\DisabledItems")
                If (Not res Is Nothing) Then
                    res.Close()
                    ' Write access is needed on the parent because DeleteSubKeyTree is called on
                    ' the parent, not on the child; Using disposes the handle even if the delete
                    ' throws.
                    Using rk As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency", True)
                        If (Not rk Is Nothing) Then
                            rk.DeleteSubKeyTree("DisabledItems")
                            ' Flush forces the deletion to be written out now instead of whenever
                            ' the registry lazily persists it.
                            My.Computer.Registry.CurrentUser.Flush()
                            myLogging.LogDebug("PowerPoint document recovery settings removed.")
                        End If
                    End Using
                End If
            End If
        Catch ex As Exception
            myLogging.LogDebug("Failed to delete document recovery settings " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same existence check, writable reopen and delete as above, applied to the DocumentRecovery
    ''' subkey.
    ''' </summary>
    Private Sub DeletePowerPointDocumentRecoverySettings(ByVal version As String)
        Try
            Dim res = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency")
            If (Not res Is Nothing) Then
                res.Close()
                res = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency\DocumentRecovery")
                If (Not res Is Nothing) Then
                    res.Close()
                    Using rk As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & version & "\PowerPoint\Resiliency", True)
                        If (Not rk Is Nothing) Then
                            rk.DeleteSubKeyTree("DocumentRecovery")
                            My.Computer.Registry.CurrentUser.Flush()
                            myLogging.LogDebug("PowerPoint document recovery settings removed.")
                        End If
                    End Using
                End If
            End If
        Catch ex As Exception
            myLogging.LogDebug("Failed to delete document recovery settings " & ex.Message)
        End Try
    End Sub
    Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
        Dim rc As String
        ' rc collects one line per missing component; any exception from the whole sequence is
        ' swallowed by the outer Catch, so startup continues.
        Try
            rc = ""
            Try
                ' Versions 9.0 through 15.0 are cleaned, skipping 13.0. Each version gets its own
                ' Try, so an error escaping one version does not skip the later ones.
                DeletePowerPointDisabledSettings("9.0")
                DeletePowerPointDocumentRecoverySettings("9.0")
            Catch exo As Exception
                myLogging.LogDebug("Failed to delete document recovery settings " & exo.Message)
            End Try
            Try
                DeletePowerPointDisabledSettings("10.0")
                DeletePowerPointDocumentRecoverySettings("10.0")
            Catch exo As Exception
                myLogging.LogDebug("Failed to delete document recovery settings " & exo.Message)
            End Try
            Try
                DeletePowerPointDisabledSettings("11.0")
                DeletePowerPointDocumentRecoverySettings("11.0")
            Catch exo As Exception
                myLogging.LogDebug("Failed to delete document recovery settings " & exo.Message)
            End Try
            Try
                DeletePowerPointDisabledSettings("12.0")
                DeletePowerPointDocumentRecoverySettings("12.0")
            Catch exo As Exception
                myLogging.LogDebug("Failed to delete document recovery settings " & exo.Message)
            End Try
            Try
                DeletePowerPointDisabledSettings("14.0")
                DeletePowerPointDocumentRecoverySettings("14.0")
            Catch exo As Exception
                myLogging.LogDebug("Failed to delete document recovery settings " & exo.Message)
            End Try
            Try
                DeletePowerPointDisabledSettings("15.0")
                DeletePowerPointDocumentRecoverySettings("15.0")
            Catch exo As Exception
                myLogging.LogDebug("Failed to delete document recovery settings " & exo.Message)
            End Try
            If (Not IsComponentInstalled("PowerPoint.Application")) Then
                ' Lines are joined with CRLF, so if both checks fail rc holds two lines,
                ' PowerPoint first.
                If (rc <> "") Then rc = rc & vbCrLf
                rc = rc & "Could not launch Microsoft PowerPoint"
            End If
            If (Not IsComponentInstalled("ShockwaveFlash.ShockwaveFlash")) Then
                If (rc <> "") Then rc = rc & vbCrLf
                rc = rc & "Could not launch Shockwave Flash player"
            End If
            If (rc <> "") Then
                ' After the user dismisses the box, End terminates the process at once, skipping
                ' normal shutdown.
                MsgBox(rc, MsgBoxStyle.Critical, My.Application.Info.ProductName)
                End
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        On Error Resume Next
        ' Setting ExitApplication to False keeps the application running after any unhandled
        ' exception, and On Error Resume Next stops this handler from raising one itself.
        e.ExitApplication = False
    End Sub
    ''' <summary>
    ''' Probes a ProgID by actually creating a late-bound instance. On Error Resume Next turns a
    ''' creation failure into an Err code instead of an exception.
    ''' </summary>
    Private Function IsComponentInstalled(ByVal progid) As Boolean
        On Error Resume Next

        Dim objT
        IsComponentInstalled = False
        objT = CreateObject(progid)
        ' With Resume Next active, Err.Number stays 0 only if CreateObject succeeded.
        If Err.Number = 0 Then IsComponentInstalled = True
        ' The probe instance is released right away so the check leaves no COM reference held by
        ' this process.
        If (Not objT Is Nothing) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objT)
        objT = Nothing
    End Function
End Class
End Namespace
