''' <summary>
''' The "New …" dialogs of the Actions ribbon and the explorer menus ask only for a name; the
''' caller fills in the rest of the new object and sends it to the server. OK stays disabled
''' while the name is empty.
''' </summary>
Public Class NewNameDialog
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public and WithEvents so the caller can read the name after ShowDialog returns OK; the base
    ''' class's TextChanged handler and AddPlaylist's Input_Changed both handle its text changes.
    ''' </summary>
    Public WithEvents txtName As New TextBox
    ''' <summary>
    ''' Protected so subclasses can set Enabled by their own rule, as AddPlaylist does.
    ''' </summary>
    Protected WithEvents btnOK As New Button
    Protected btnCancel As New Button

    ''' <summary>
    ''' extraHeight grows the client area and moves OK and Cancel down by the same amount, leaving
    ''' room below the text box for a subclass's controls; AddPlaylist passes 50, giving a 320 x 140
    ''' client area with the buttons at y = 106.
    ''' </summary>
    Protected Sub New(ByVal caption As String, ByVal prompt As String, ByVal extraHeight As Integer)
        Text = caption
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 90 + extraHeight)
        Dim lbl As New Label
        lbl.Text = prompt : lbl.Location = New Point(12, 12) : lbl.AutoSize = True
        Controls.Add(lbl)
        txtName.SetBounds(12, 32, 296, 22)
        ' OK starts disabled because the text box starts empty. The buttons' DialogResult values
        ' close the modal dialog with that result without any click handler.
        btnOK.Text = "OK" : btnOK.DialogResult = DialogResult.OK : btnOK.Enabled = False
        btnCancel.Text = "Cancel" : btnCancel.DialogResult = DialogResult.Cancel
        btnOK.SetBounds(152, 56 + extraHeight, 75, 25) : btnCancel.SetBounds(233, 56 + extraHeight, 75, 25)
        ' Enter acts as OK and Escape as Cancel.
        AcceptButton = btnOK : CancelButton = btnCancel
        Controls.AddRange(New Control() {txtName, btnOK, btnCancel})
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.TextChanged
        ' Trim only decides whether OK is enabled, so a name of spaces alone is refused. The
        ' caller still gets txtName.Text exactly as typed.
        btnOK.Enabled = txtName.Text.Trim <> ""
    End Sub
End Class

Public Class AddPlayer
    Inherits NewNameDialog
    Public Sub New()
        MyBase.New("New player", "Computer name of the player:", 0)
    End Sub
End Class

Public Class AddGroup
    Inherits NewNameDialog
    Public Sub New()
        MyBase.New("New group", "Name of the group:", 0)
    End Sub
End Class

Public Class AddTicker
    Inherits NewNameDialog
    Public Sub New()
        MyBase.New("New ticker", "Name of the ticker:", 0)
    End Sub
End Class

''' <summary>A new playlist also needs its kind; OK waits until one is chosen.</summary>
Public Class AddPlaylist
    Inherits NewNameDialog
    ''' <summary>
    ''' Both buttons sit on the form, so checking one unchecks the other. Neither starts checked,
    ''' which keeps OK disabled until a kind is chosen.
    ''' </summary>
    Public WithEvents RadioButtonVideoPlaylist As New RadioButton
    Public WithEvents RadioButtonAudioPlaylist As New RadioButton

    Public Sub New()
        MyBase.New("New playlist", "Name of the playlist:", 50)
        ' The rows at y = 60 and 84 fit in the 50 extra pixels between the text box, which ends at
        ' y = 54, and the buttons moved down to y = 106.
        RadioButtonVideoPlaylist.Text = "Video playlist" : RadioButtonVideoPlaylist.SetBounds(12, 60, 200, 22)
        RadioButtonAudioPlaylist.Text = "Audio playlist" : RadioButtonAudioPlaylist.SetBounds(12, 84, 200, 22)
        Controls.AddRange(New Control() {RadioButtonVideoPlaylist, RadioButtonAudioPlaylist})
    End Sub

    Private Sub Input_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.TextChanged, RadioButtonVideoPlaylist.CheckedChanged, RadioButtonAudioPlaylist.CheckedChanged
        btnOK.Enabled = txtName.Text.Trim <> "" AndAlso (RadioButtonVideoPlaylist.Checked Or RadioButtonAudioPlaylist.Checked)
    End Sub
End Class
