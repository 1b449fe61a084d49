' Stand-in for the WScript.Shell COM library (IWshRuntimeLibrary: WshShellClass, IWshShell,
' IWshShortcut). There are no shell links here, so Save writes a small text file under the .lnk name
' that holds the shortcut's target, working folder, description and window style.
Imports System.IO

Namespace IWshRuntimeLibrary

    Public Interface IWshShell
        Function CreateShortcut(ByVal PathLink As String) As Object
    End Interface

    Public Interface IWshShortcut
        Property TargetPath As String
        Property WorkingDirectory As String
        Property Description As String
        Property WindowStyle As Integer
        Sub Save()
    End Interface

    Public Class WshShellClass
        Implements IWshShell

        ''' <summary>Like WScript.Shell, only .lnk and .url paths name a shortcut.</summary>
        Public Function CreateShortcut(ByVal PathLink As String) As Object Implements IWshShell.CreateShortcut
            Dim ext As String = Path.GetExtension(PathLink).ToLowerInvariant()
            If ext <> ".lnk" AndAlso ext <> ".url" Then
                Throw New ArgumentException("The shortcut pathname must end with .lnk or .url.", NameOf(PathLink))
            End If
            Return New WshShortcut(PathLink)
        End Function
    End Class

    Friend Class WshShortcut
        Implements IWshShortcut

        Private ReadOnly _fullName As String

        Friend Sub New(ByVal pathLink As String)
            _fullName = pathLink
        End Sub

        Public Property TargetPath As String = "" Implements IWshShortcut.TargetPath
        Public Property WorkingDirectory As String = "" Implements IWshShortcut.WorkingDirectory
        Public Property Description As String = "" Implements IWshShortcut.Description
        Public Property WindowStyle As Integer = 1 Implements IWshShortcut.WindowStyle

        Public Sub Save() Implements IWshShortcut.Save
            File.WriteAllLines(_fullName, {
                "TargetPath=" & TargetPath,
                "WorkingDirectory=" & WorkingDirectory,
                "Description=" & Description,
                "WindowStyle=" & WindowStyle})
        End Sub
    End Class

End Namespace
