''' <summary>
''' Warning dialog whose load handler sets an optional icon from the program folder, a fixed title,
''' and the program name in both labels.
''' </summary>
Public Class frmWarningTickerModified

    Private Sub frmTipTickerModified_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        'set form icon
        Dim strCurrentFolder, strIconPath As String
        strCurrentFolder = System.Reflection.Assembly.GetExecutingAssembly.Location
        strIconPath = System.IO.Path.GetDirectoryName(strCurrentFolder) & "\icon.ico"
        If (System.IO.File.Exists(strIconPath) = True) Then
            Me.Icon = New System.Drawing.Icon(strIconPath)
        End If

        Me.Text = "Ticker was modified"
        ' Each #ProgramName# marker in the label text becomes ccProgramName, and text without the
        ' marker stays unchanged.
        Me.lblExplanation.Text = Replace(Me.lblExplanation.Text, "#ProgramName#", ccProgramName)
        Me.lblActions.Text = Replace(Me.lblActions.Text, "#ProgramName#", ccProgramName)
    End Sub
End Class
