' Shows a schedule's stream in a top-most form holding the wmMMS player. MMSStart sizes the form
' through SetSizeMMS, then loads the channel only when its URL changed, or replays it when the
' geometry changed. MMSStart stores the schedule, and IsDifferent compares against it. Stop hides
' the form and clears the URL.
Imports ValneRio.mileLio.clsLocalDatabase
Public Class frmMMS

  Private CurrentSchedule As Schedule = Nothing

  ''' <summary>
  ''' Returns True when nothing has been shown yet and a schedule is given, or when any of the six
  ''' MMS fields differ; for example, MMSTop 10 against 20 gives True. A Nothing argument gives
  ''' False.
  ''' </summary>
  Public Function IsDifferent(Schedule As Schedule) As Boolean
    If CurrentSchedule Is Nothing And Not Schedule Is Nothing Then
      Return True
    ElseIf Not CurrentSchedule Is Nothing And Not Schedule Is Nothing Then
      If CurrentSchedule.MMSChannel <> Schedule.MMSChannel Then
        Return True
      End If
      If CurrentSchedule.MMSMode <> Schedule.MMSMode Then
        Return True
      End If
      If CurrentSchedule.MMSTop <> Schedule.MMSTop Then
        Return True
      End If
      If CurrentSchedule.MMSLeft <> Schedule.MMSLeft Then
        Return True
      End If
      If CurrentSchedule.MMSWidth <> Schedule.MMSWidth Then
        Return True
      End If
      If CurrentSchedule.MMSHeight <> Schedule.MMSHeight Then
        Return True
      End If
    End If
    Return False
  End Function

  Public Sub MMSStart(Schedule As Schedule)
    ' Any failing step is skipped, so the later steps still run and CurrentSchedule is still
    ' updated.
    On Error Resume Next
    Me.TopMost = True
    Me.Visible = True
    Me.BringToFront()
    myLogging.LogDebug("StartMMS " & Schedule.MMSChannel)
    ' A True result means the form moved or resized; playback is stopped here and resumed below if
    ' the URL is unchanged.
    Dim NeedToStop As Boolean = SetSizeMMS(Schedule)
    If NeedToStop Then
      myLogging.LogDebug("StartMMS 1 " & Schedule.MMSChannel)
      wmMMS.Ctlcontrols.stop()
    End If
    ' A new channel is loaded with volume and mute taken from myPlayer and looped, so the stream
    ' repeats.
    If wmMMS.URL <> Schedule.MMSChannel Then
      myLogging.LogDebug("StartMMS 2 " & Schedule.MMSChannel)
      wmMMS.URL = Schedule.MMSChannel
      wmMMS.settings.volume = CInt(myPlayer.Player.SoundVolume)
      wmMMS.settings.mute = Not myPlayer.Player.SoundEnabled
      wmMMS.settings.setMode("loop", True)
      wmMMS.Ctlcontrols.play()
      wmMMS.Visible = True
    Else
      myLogging.LogDebug("StartMMS 3 " & Schedule.MMSChannel)
      ' With the same URL, playback is touched only if it was stopped above.
      If NeedToStop Then
        wmMMS.Ctlcontrols.play()
      End If
    End If
    CurrentSchedule = Schedule
    myLogging.LogDebug("StartMMS 4 " & Schedule.MMSChannel)
  End Sub

  ''' <summary>
  ''' mFull places the form at ScreenXmin, ScreenYmin with myViewer's size, and mView offsets the
  ''' form from myViewer's position by the schedule's values (Left 100 plus MMSLeft 50 gives 150).
  ''' Other modes change nothing and return False, and an exception also ends with False.
  ''' </summary>
  Private Function SetSizeMMS(Schedule As Schedule) As Boolean
    Dim i As Boolean = False
    Try
      Select Case Schedule.MMSMode
        Case Server.MMSMode.mFull
          If Me.Left <> ScreenXmin Then
            Me.Left = ScreenXmin
            i = True
          End If
          If Me.Top <> ScreenYmin Then
            Me.Top = ScreenYmin
            i = True
          End If
          If Me.Width <> myViewer.Width Then
            Me.Width = myViewer.Width
            i = True
          End If
          If Me.Height <> myViewer.Height Then
            Me.Height = myViewer.Height
            i = True
          End If
        Case Server.MMSMode.mView
          If Me.Left <> myViewer.Left + Schedule.MMSLeft Then
            Me.Left = CInt(myViewer.Left + Schedule.MMSLeft)
            i = True
          End If
          If Me.Top <> myViewer.Top + Schedule.MMSTop Then
            Me.Top = CInt(myViewer.Top + Schedule.MMSTop)
            i = True
          End If
          If Me.Width <> Schedule.MMSWidth Then
            Me.Width = CInt(Schedule.MMSWidth)
            i = True
          End If
          If Me.Height <> Schedule.MMSHeight Then
            Me.Height = CInt(Schedule.MMSHeight)
            i = True
          End If
      End Select
      Return i
    Catch ex As Exception
    End Try
  End Function

  ''' <summary>
  ''' Clearing the URL makes the comparison in MMSStart differ, so the next start always reloads;
  ''' CurrentSchedule is kept.
  ''' </summary>
  Public Sub [Stop]()
    On Error Resume Next
    Me.Visible = False
    wmMMS.Ctlcontrols.stop()
    wmMMS.URL = ""
    wmMMS.URL = Nothing
  End Sub

  Private Sub wmMMS_ErrorEvent(sender As Object, e As System.EventArgs) Handles wmMMS.ErrorEvent
    Try
      ' Reads the first entry of the player's error list; any failure while reading or logging it
      ' is ignored.
      Dim errorDescription As String = CStr(wmMMS.Error.item(0).errorDescription)
      myLogging.LogEvent("MMS player reports error: " & errorDescription, EventLogEntryType.Error)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub frmMMS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    On Error Resume Next
    'Avoid cross-threading errors
    Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
    ' Each Load adds another handler instance.
    Dim t = New ThreadExceptionHandler
    AddHandler Application.ThreadException, AddressOf t.Application_ThreadException
  End Sub

  Private Sub frmMMS_Resize(sender As Object, e As EventArgs) Handles Me.Resize
  End Sub

  Public Delegate Sub PlaylistDel(ByVal value As Schedule)

  Public Sub New()
    ' Dit aanroepen is vereist voor de Windows Form Designer.
    InitializeComponent()
    ' Voeg eventueel initialisatiecode toe nadat InitializeComponent is aangeroepen.
    wmMMS.uiMode = "None"
    wmMMS.stretchToFit = True
  End Sub

End Class
