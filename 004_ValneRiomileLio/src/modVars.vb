Imports System.Threading

''' <summary>
''' The player kernel's shared objects and the few routines every part of it calls: closing the
''' whole program, the tray text and the viewer's own thread.
''' </summary>
Public Module modVars

    ' Logging comes first: every object created after it logs through it.
    Public myLogging As New clsLogging
    Public myPlayer As New clsPlayer
    Public myLocalDatabase As New clsLocalDatabase
    Public myServer As New clsServerConnection
    Public myUI As New clsUI
    Public myIO As New clsIO
    Public mySynchronization As New clsSynchronization

    ''' <summary>
    ''' The remoting proxy of the server, set by myServer once it is connected.
    ''' </summary>
    Public _server As Server
    Public _configfile As String
    Public myViewer As frmViewer
    Public myNotify As NotifyIcon
    Public _mainform As Form
    Public _mainformhandle As IntPtr
    Public _RestartAfterExceptionInitialized As Boolean = False

    ''' <summary>
    ''' The display area of the viewer. Xmax and Ymax hold the width and height once a monitor is
    ''' chosen, or the right and bottom edges of all screens together.
    ''' </summary>
    Public ScreenXmin As Integer
    Public ScreenYmin As Integer
    Public ScreenXmax As Integer
    Public ScreenYmax As Integer

    Public myPowerpointRunning As Boolean = False
    Public myPowerPointSingleSlideShowMode As Boolean = False

    ''' <summary>
    ''' Shuts the kernel down from any thread: the viewer, the server connection and the folder
    ''' synchronization stop, the main form closes (restoring taskbar and hooks) and the process
    ''' ends.
    ''' </summary>
    Public Sub CloseAll()
        On Error Resume Next
        If myViewer IsNot Nothing Then myViewer.DialogResult = DialogResult.OK
        If myServer IsNot Nothing Then myServer.Stop()
        If mySynchronization IsNot Nothing Then mySynchronization.StopTimer()
        If _mainform IsNot Nothing Then _mainform.Invoke(New MethodInvoker(AddressOf _mainform.Close))
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' The tray tip: the program name and the state of the server connection, cut to the 63
    ''' characters a tray tip may hold.
    ''' </summary>
    Public Sub SetNotifyIconText()
        On Error Resume Next
        If myNotify Is Nothing Then Exit Sub
        Dim s As String = ccProgramName
        If myServer IsNot Nothing Then
            If myServer.Connected Then
                s &= " - connected to " & myServer.ServerComputerName
            Else
                s &= " - not connected"
            End If
        End If
        If s.Length > 63 Then s = s.Substring(0, 63)
        myNotify.Text = s
    End Sub

    ''' <summary>
    ''' Runs the viewer on the calling (STA) thread until it is closed. Start runs once the form is
    ''' shown, inside the modal loop, because it makes the form visible itself.
    ''' </summary>
    Public Sub StartViewer()
        Dim viewer As frmViewer = Nothing
        Try
            viewer = New frmViewer
            myViewer = viewer
            AddHandler viewer.Shown, AddressOf Viewer_Shown
            viewer.ShowDialog()
        Catch ex As Exception
            myLogging.LogEvent("Failed to run viewer: " & ex.Message, EventLogEntryType.Error)
        Finally
            ' Cleared last: while this thread lives, a viewer is either in myViewer or not yet made.
            If viewer IsNot Nothing Then viewer.Dispose()
            If myViewer Is viewer Then myViewer = Nothing
        End Try
    End Sub

    Private Sub Viewer_Shown(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, frmViewer).Start()
    End Sub

End Module

''' <summary>
''' Kinds of playlist item, as far as the local database's debug logging tells them apart; the
''' values are those of AssignmentType.
''' </summary>
Public Enum ePlaylistItemType
    Presentation = 1
End Enum
