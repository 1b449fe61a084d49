' Dialog for mail alert settings that can send a test message through the assigned server object.
' OK and Cancel set DialogResult and close the form. SetControls alone decides which controls are
' enabled, and the checkbox changes, the text box Validating events and the Shown event all route
' through it. Server and ConnectionID must be assigned before Test is pressed.
Imports System.ComponentModel

Public Class frmMailAlerts
    ''' <summary>
    ''' If Server is left as Nothing, pressing Test raises an exception that the Catch block reports
    ''' as a test mail error.
    ''' </summary>
    Public Server As ValneRio.MileLio.Server
    Public ConnectionID As Guid

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonTest.Click
        Try
            ' The port is checked before CInt runs, so a non-numeric port reports "Port is
            ' invalid." instead of a cast error.
            If Not IsNumeric(TextBoxPort.Text) Then Throw New Exception("Port is invalid.")

            Dim strMessage, StrSubject As String
            StrSubject = "Test mail message from your " & ccProgramGroupName
            strMessage = "This is a manually requested test mail."
            ' The success box appears only if SendMail returns without throwing; any exception it
            ' raises is shown with its message instead.
            Server.SendMail(Me.ConnectionID,
                            TextBoxFrom.Text,
                            TextBoxTo.Text,
                            TextBoxCc.Text,
                            TextBoxSMTP.Text,
                            StrSubject,
                            strMessage,
                            CInt(TextBoxPort.Text),
                            CheckBoxRequiresAuthentication.Checked,
                            TextBoxUserName.Text,
                            TextBoxPassword.Text,
                            CheckBoxSSL.Checked,
                            True)
            MsgBox("Test mail successfully sent.",
                   MsgBoxStyle.Information + MsgBoxStyle.OkOnly,
                   ccProgramName)
        Catch ex As Exception
            MsgBox("Test mail error: " & ex.Message,
                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                   ccProgramName)
        End Try
    End Sub

    Private Sub CheckBoxEnabled_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxEnabled.CheckedChanged
        SetControls()
    End Sub

    Private Sub SetControls()
        ' Test starts disabled and is enabled only when alerts are enabled and To, From and SMTP
        ' are all non-empty. For example, a blank SMTP box keeps it disabled. Cc is optional,
        ' although its Validating event also calls here.
        ButtonTest.Enabled = False
        If CheckBoxEnabled.Checked AndAlso
           ((TextBoxTo.Text.Length > 0) And
           (TextBoxFrom.Text.Length > 0) And
           (TextBoxSMTP.Text.Length > 0)) Then ButtonTest.Enabled = True

        ' The credential fields follow the authentication checkbox even when alerts are disabled.
        LabelUserName.Enabled = CheckBoxRequiresAuthentication.Checked
        LabelPassword.Enabled = CheckBoxRequiresAuthentication.Checked
        TextBoxUserName.Enabled = CheckBoxRequiresAuthentication.Checked
        TextBoxPassword.Enabled = CheckBoxRequiresAuthentication.Checked
    End Sub

    ''' <summary>
    ''' Validating fires when focus leaves the box, so the Test button updates then, not on each
    ''' keystroke.
    ''' </summary>
    Private Sub TextBoxCc_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBoxCc.Validating
        SetControls()
    End Sub

    Private Sub TextBoxFrom_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBoxFrom.Validating
        SetControls()
    End Sub

    Private Sub TextBoxSMTP_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBoxSMTP.Validating
        SetControls()
    End Sub

    Private Sub TextBoxTo_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles TextBoxTo.Validating
        SetControls()
    End Sub

    Private Sub frmMailAlerts_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Sets the initial enabled state when the dialog is first displayed.
        SetControls()
    End Sub

    Private Sub CheckBoxRequiresAuthentication_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxRequiresAuthentication.CheckedChanged
        SetControls()
    End Sub
End Class
