' Watches a running PowerPoint slideshow by polling, and raises SlideShowEnded when it closes. It
' also adds a click-triggered Appear animation to a shape. PowerPointSlideShowStarted records how
' many slideshow windows are open and starts a one-shot 100 ms timer. Each Elapsed tick compares
' the current window count with that baseline and re-arms the timer in its Finally block.
' PowerPointSlideShowStopped clears the timer, which ends the re-arming.
Imports System.Timers
Imports Microsoft.VisualBasic.FileIO

Public Class clsPowerPointSpecific
    Private WithEvents _tmrPowerPointEvents As System.Timers.Timer
    ''' <summary>
    ''' Baseline window count captured at start; a later count below it means a show closed, e.g. 1
    ''' at start and 0 now.
    ''' </summary>
    Private _currentSlideshows As Integer = 0
    Private _currentSlideShowPosition As Integer = 0
    Public Event SlideShowEnded()
    Public Event SlideShowNextSlide(Position As Integer)

    Public Sub AddEffect(ByVal slide As Microsoft.Office.Interop.PowerPoint.Slide, ByVal shnew As Microsoft.Office.Interop.PowerPoint.Shape)
        Dim Seq As Microsoft.Office.Interop.PowerPoint.Sequence
        Dim Efct As Microsoft.Office.Interop.PowerPoint.Effect
        Seq = slide.TimeLine.MainSequence
        'Added Effect then modify
        Efct = Seq.AddEffect(shnew, Microsoft.Office.Interop.PowerPoint.MsoAnimEffect.msoAnimEffectAppear, Microsoft.Office.Interop.PowerPoint.MsoAnimateByLevel.msoAnimateLevelNone, Microsoft.Office.Interop.PowerPoint.MsoAnimTriggerType.msoAnimTriggerOnPageClick, Index:=-1)
        ' These play settings apply to media shapes: play when the effect fires, play once, and
        ' rewind afterwards.
        With Efct.EffectInformation.PlaySettings
            .LoopUntilStopped = Microsoft.Office.Core.MsoTriState.msoFalse
            .RewindMovie = Microsoft.Office.Core.MsoTriState.msoTrue
            .PlayOnEntry = Microsoft.Office.Core.MsoTriState.msoTrue
        End With
        Seq = Nothing

    End Sub

    ''' <summary>
    ''' The assigned value is never read; any assignment turns the startup dialog off on the given
    ''' application.
    ''' </summary>
    WriteOnly Property ShowStartupDialog(ByVal ppt As Microsoft.Office.Interop.PowerPoint.Application) As Boolean
        Set(value As Boolean)
            ppt.ShowStartupDialog = Microsoft.Office.Core.MsoTriState.msoFalse
        End Set
    End Property

    Public Sub PowerPointSlideShowStart(f As String)
    End Sub

    Public Sub PowerPointSlideShowStarted()
        myLogging.LogDebug("powerpoint events start")
        ' 600 attempts with 100 ms sleeps give about 60 seconds. SlideShowWindows(1) throws until
        ' a show window exists, so each failure waits and tries again.
        For x As Integer = 1 To 600 'max 60 seconds
            myLogging.LogDebug("PowerPointSlideShowStarted 1")
            Try
                ' If the viewer or its PowerPoint is Nothing, the loop still reaches Exit For and
                ' returns without starting the timer.
                If myViewer IsNot Nothing Then
                    myLogging.LogDebug("PowerPointSlideShowStarted 2")
                    If myViewer.myPowerPoint IsNot Nothing Then
                        myLogging.LogDebug("PowerPointSlideShowStarted 3")
                        _currentSlideshows = myViewer.myPowerPoint.SlideShowWindows.Count
                        _currentSlideShowPosition = myViewer.myPowerPoint.SlideShowWindows(1).View.CurrentShowPosition
                        _tmrPowerPointEvents = New System.Timers.Timer()
                        ' One-shot timer: the Elapsed handler restarts it when it finishes, so
                        ' ticks never overlap even if a check is slow.
                        _tmrPowerPointEvents.AutoReset = False
                        _tmrPowerPointEvents.Interval = 100
                        _tmrPowerPointEvents.Enabled = True
                        myLogging.LogDebug("PowerPointSlideShowStarted 4")
                    End If
                End If
                myLogging.LogDebug("powerpoint events start done")
                Exit For
            Catch ex As Exception
                myLogging.LogDebug("(warning) PowerPointSlideShowStarted " & ex.Message)
                If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                    ' Decrementing the counter means a busy-server reply does not use up one of
                    ' the 600 attempts, so retries continue for as long as PowerPoint stays busy.
                    x -= 1
                    Threading.Thread.Sleep(100)
                Else
                    myLogging.LogDebug("Error PowerPointSlideShowStarted: " & ex.Message)
                    Threading.Thread.Sleep(100)
                End If
            End Try
        Next
    End Sub
    Public Sub PowerPointSlideShowStopped()
        ' Errors while stopping are ignored, so teardown always runs to the end.
        On Error Resume Next
        If _tmrPowerPointEvents IsNot Nothing Then
            myLogging.LogDebug("powerpoint events stop")
            _tmrPowerPointEvents.Enabled = False
            ' Clearing the field is what stops polling, because the Elapsed handler only restarts
            ' a timer that is not Nothing.
            _tmrPowerPointEvents = Nothing
            myLogging.LogDebug("powerpoint events stop done")
        End If

    End Sub


    Private Sub _tmrPowerPointEvents_Disposed(sender As Object, e As EventArgs) Handles _tmrPowerPointEvents.Disposed
        myLogging.LogDebug("_tmrPowerPointEvents_Disposed ")
    End Sub

    Private Sub _tmrPowerPointEvents_Elapsed(sender As Object, e As ElapsedEventArgs) Handles _tmrPowerPointEvents.Elapsed
        Try
            Try
                If myViewer IsNot Nothing Then
                    If myViewer.myPowerPoint IsNot Nothing Then
                        For x As Integer = 1 To 600 'max 60 seconds
                            Try
                                Dim slideshows As Microsoft.Office.Interop.PowerPoint.SlideShowWindows = myViewer.myPowerPoint.SlideShowWindows
                                ' Compares against the baseline rather than zero, so one window
                                ' closing counts as the end even while other windows remain open.
                                If slideshows.Count < _currentSlideshows Then
                                    myLogging.LogDebug("powerpoint events raise slideshowended")
                                    ' Stopping first clears the timer, so the Finally block does
                                    ' not re-arm it after the event.
                                    PowerPointSlideShowStopped()
                                    RaiseEvent SlideShowEnded()
                                    Exit Sub
                                End If
                                slideshows = Nothing
                                Exit For
                            Catch ex As Exception
                                myLogging.LogDebug("(warning) _tmrPowerPointEvents_Elapsed " & ex.Message)
                                If ex.Message.Contains("(RPC_E_SERVERCALL_RETRYLATER)") Then
                                    x -= 1
                                    Threading.Thread.Sleep(100)
                                ElseIf ex.Message.Contains("HRESULT: 0x800706BA") Then
                                    'their powerpoint has disappeared
                                    myLogging.LogDebug("powerpoint events raise slideshowended")
                                    PowerPointSlideShowStopped()
                                    RaiseEvent SlideShowEnded()
                                    Exit Sub
                                Else
                                    ' Other errors go straight to the next attempt without
                                    ' sleeping, up to 600 times; the tick then ends and the
                                    ' Finally block schedules a fresh check.
                                    myLogging.LogDebug("Error _tmrPowerPointEvents_Elapsed: " & ex.Message)
                                End If
                            End Try
                        Next
                    End If
                End If
            Catch ex As Exception
                myLogging.LogDebug("(warning) _tmrPowerPointEvents_Elapsed " & ex.Message)
            End Try
        Finally
            ' Re-arms the one-shot timer for another 100 ms check unless
            ' PowerPointSlideShowStopped has cleared it.
            If _tmrPowerPointEvents IsNot Nothing Then
                _tmrPowerPointEvents.Start()
            End If
        End Try
    End Sub

End Class
