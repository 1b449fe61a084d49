''' <summary>A by-value snapshot of a file on the server, with UTC times.</summary>
<Serializable()> Public Class IOFileInfo
    Public Property Name As String
    Public Property FullName As String
    Public Property CreationTimeUTC As Date
    Public Property LastAccessTimeUTC As Date
    Public Property LastWriteTimeUTC As Date
    Public Property Attributes As Integer
End Class

''' <summary>A by-value snapshot of a folder on the server: its files and its immediate subfolders.</summary>
<Serializable()> Public Class IODirectoryInfo
    Private _files() As IOFileInfo = New IOFileInfo() {}
    Private _dirs() As IODirectoryInfo = New IODirectoryInfo() {}
    Public Property Name As String
    Public Property Exists As Boolean

    Public Sub SetContent(ByVal files() As IOFileInfo, ByVal dirs() As IODirectoryInfo)
        _files = files
        _dirs = dirs
    End Sub
    Public Function GetFiles() As IOFileInfo()
        Return _files
    End Function
    Public Function GetDirectories() As IODirectoryInfo()
        Return _dirs
    End Function
End Class
