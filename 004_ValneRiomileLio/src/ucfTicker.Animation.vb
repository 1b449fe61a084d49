Imports System.Windows.Threading

Partial Public Class ucfTicker

    Partial Public Class NextItemThread
        ''' <summary>
        ''' Runs AnimateTicker(value) on the thread of the WPF control, as Animate(False) does.
        ''' </summary>
        Public Sub StartThread()
            Try
                _me.UserControl11.Dispatcher.BeginInvoke(DispatcherPriority.Send, New AnimateDelegate(AddressOf _me.AnimateTicker), value)
            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' One pass of the text across the strip has ended: the next pass starts, with the text,
    ''' colours and speed as they are now.
    ''' </summary>
    Private Sub Animation_Completed(ByVal sender As Object, ByVal e As EventArgs) Handles da.Completed, daX.Completed
        AnimateTicker(True)
    End Sub

End Class
