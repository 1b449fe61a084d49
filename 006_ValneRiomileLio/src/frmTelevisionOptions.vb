' Shows a dialog that edits a TelevisionOptions object in a property grid, using an icon beside
' the executable if one exists, and keeps the dialog open on OK while the minimum channel is not
' below the maximum.
Imports System.IO
Imports System.Reflection

Public Class frmTelevisionOptions
    Public Properties As New TelevisionOptions

    Private Sub frmTelevisionSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strIconFile As String
        ' Any error while loading the icon is skipped, so the grid is still bound.
        On Error Resume Next
        strIconFile = System.Reflection.Assembly.GetExecutingAssembly().Location
        strIconFile = Path.Combine(Path.GetDirectoryName(strIconFile), "icon.ico")
        If File.Exists(strIconFile) Then
            Me.Icon = New System.Drawing.Icon(strIconFile)
        End If
        PropertyGrid1.SelectedObject = Me.Properties
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If Me.Properties.MinimumChannel >= Me.Properties.MaximumChannel Then
            MsgBox("The value of the maximum channel number must be larger than the minimum channel number.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ccProgramName)

            ' Resetting DialogResult to None keeps a modal dialog open for correction; equal
            ' values such as 5 and 5 are rejected too.
            Me.DialogResult = DialogResult.None
        End If
    End Sub
End Class
