''' <summary>
''' Folder picker of the software distribution wizard: ShowBrowser shows the folder browser and
''' Path holds the chosen folder.
''' </summary>
Public Class OpenDirectoryDialog
    Public Path As String = ""

    Public Function ShowBrowser() As DialogResult
        Using fbd As New FolderBrowserDialog
            fbd.Description = "Select the folder that holds the new version"
            fbd.SelectedPath = Path
            Dim result As DialogResult = fbd.ShowDialog()
            If result = DialogResult.OK Then Path = fbd.SelectedPath
            Return result
        End Using
    End Function
End Class
