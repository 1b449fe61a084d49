Partial Class PlaylistTab

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'PlaylistTab
        '
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PlaylistDetails1 As PlaylistDetails
End Class
