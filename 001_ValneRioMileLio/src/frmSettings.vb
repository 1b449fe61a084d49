Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Site settings shown by ProjectInstaller after install: the port the service listens on, kept as
''' ServerPortNumber in the config file MileLioServer reads (CommonApplicationData\ValneRio\mileLio Server.xml,
''' whichever program shows the form).
''' </summary>
Public Class frmSettings
    Inherits Form

    Private lblPort As New Label
    Private txtPort As New NumericUpDown
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Me.Text = ccProgramName & " settings"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Drawing.Size(280, 90)
        lblPort.Text = "Server port number:"
        lblPort.SetBounds(12, 15, 120, 20)
        ' The limits match the TCP port range, so the control cannot hold 0 or anything above
        ' 65535.
        txtPort.Minimum = 1
        txtPort.Maximum = 65535
        txtPort.SetBounds(140, 12, 120, 20)
        btnOK.Text = "OK"
        btnOK.SetBounds(104, 52, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(185, 52, 75, 25)
        Me.Controls.AddRange(New Control() {lblPort, txtPort, btnOK, btnCancel})
        ' Enter clicks OK, which runs its save handler; Escape clicks Cancel.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        ' 8000 stays when the setting is missing, cannot be read or is not a positive number;
        ' Val("abc") gives 0, so 8000 is kept.
        Dim port As Double = 8000
        Try
            Dim s As String = GetConfigFileSetting(ConfigFileName, "ServerPortNumber")
            If Val(s) > 0 Then port = Val(s)
        Catch ex As Exception
        End Try
        txtPort.Value = CDec(port)
    End Sub

    Private ReadOnly Property ConfigFileName() As String
        Get
            ' Worked out on each use, so the constructor and the OK handler use the same file: a
            ' company folder under the common application data folder, holding the program name
            ' plus ".xml".
            Return Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), ccProgramCompany), ccProgramName & ".xml")
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Try
            SaveConfigFileSetting(ConfigFileName, "ServerPortNumber", CStr(txtPort.Value))
            ' Setting DialogResult closes the dialog, but this line runs only after the save
            ' succeeds, so after a failed save the form stays open behind the message.
            Me.DialogResult = DialogResult.OK
        Catch ex As Exception
            MessageBox.Show(ex.Message, ccProgramName)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
