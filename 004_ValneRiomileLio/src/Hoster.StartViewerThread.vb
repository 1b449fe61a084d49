Partial Public Class Hoster

    ''' <summary>
    ''' Runs the viewer on the STA thread StartViewer makes for it, as the tray menu's Start does.
    ''' </summary>
    Public Class StartViewerThread
        Public Sub StartThread()
            modVars.StartViewer()
        End Sub
    End Class

End Class
