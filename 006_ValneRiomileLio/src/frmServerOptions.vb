''' <summary>
''' A dialog that shows a ServerOptions instance in a property grid for editing. On load it uses
''' icon.ico from the executable's folder when that file exists, and On Error Resume Next lets
''' loading continue if the icon cannot be read.
''' </summary>
Public Class frmServerOptions

    Public Properties As ServerOptions = New ServerOptions


    Private Sub frmServerSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim pathToExe As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        pathToExe = System.IO.Path.GetDirectoryName(pathToExe) + "\icon.ico"
        If System.IO.File.Exists(pathToExe) Then
            Me.Icon = New Icon(pathToExe)
        End If
        Me.PropertyGrid1.SelectedObject = Properties
    End Sub
End Class
