''' <summary>
''' Asks for the server connection: computer name, port, authentication string and whether the
''' server pushes its notices (active) or the scheduler polls for them (passive). Shown at start
''' when no server is configured and from the application menu's Server connection.
''' </summary>
Public Class frmConnection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dialog builds its controls in code and exposes them through properties. Callers set
    ''' ComputerName, PortNumber, AuthenticationString and ActiveConnection before showing it and
    ''' read them back after OK. The only check is on OK: an empty or blank computer name keeps the
    ''' dialog open.
    ''' </summary>
    Friend txtComputerName As New TextBox
    Friend nudPortNumber As New NumericUpDown
    Friend txtAuthenticationString As New TextBox
    Friend rbActive As New RadioButton
    Friend rbPassive As New RadioButton
    Friend WithEvents btnOK As New Button
    Friend btnCancel As New Button

    Public Sub New()
        Text = "Server connection"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 190)
        nudPortNumber.Minimum = 1 : nudPortNumber.Maximum = 65535
        ' The authentication string is masked as it is typed.
        txtAuthenticationString.UseSystemPasswordChar = True
        rbActive.Text = "Active (the server sends its notices)" : rbActive.Checked = True
        rbPassive.Text = "Passive (the scheduler asks for them)"
        btnOK.Text = "OK" : btnCancel.Text = "Cancel"
        ' btnOK has no DialogResult of its own, so the form closes only when btnOK_Click sets it
        ' after the check. Cancel closes the form at once.
        btnCancel.DialogResult = DialogResult.Cancel
        AcceptButton = btnOK : CancelButton = btnCancel
        Dim row As Integer = 12
        ' There is one label and field per row, 30 pixels apart, at 12, 42 and 72. That leaves row
        ' at 102, so the radio buttons sit at 102 and 126.
        For Each item As Object() In New Object()() { _
                New Object() {"Server computer name:", txtComputerName}, _
                New Object() {"Port number:", nudPortNumber}, _
                New Object() {"Authentication string:", txtAuthenticationString}}
            Dim lbl As New Label
            lbl.Text = CStr(item(0)) : lbl.Location = New Point(12, row + 3) : lbl.AutoSize = True
            Controls.Add(lbl)
            Dim c As Control = CType(item(1), Control)
            c.SetBounds(150, row, 198, 22)
            Controls.Add(c)
            row += 30
        Next
        rbActive.SetBounds(12, row, 336, 22) : rbPassive.SetBounds(12, row + 24, 336, 22)
        btnOK.SetBounds(192, 156, 75, 25) : btnCancel.SetBounds(273, 156, 75, 25)
        Controls.AddRange(New Control() {rbActive, rbPassive, btnOK, btnCancel})
    End Sub

    Public Property ComputerName() As String
        Get
            ' Trim makes a name of only spaces count as empty in btnOK_Click.
            Return txtComputerName.Text.Trim
        End Get
        Set(ByVal value As String)
            txtComputerName.Text = value
        End Set
    End Property

    Public Property PortNumber() As Integer
        Get
            Return CInt(nudPortNumber.Value)
        End Get
        Set(ByVal value As Integer)
            ' NumericUpDown throws on a value outside its range, so the value is clamped first: 0
            ' becomes 1 and 70000 becomes 65535.
            nudPortNumber.Value = Math.Max(nudPortNumber.Minimum, Math.Min(nudPortNumber.Maximum, value))
        End Set
    End Property

    Public Property AuthenticationString() As String
        Get
            Return txtAuthenticationString.Text
        End Get
        Set(ByVal value As String)
            txtAuthenticationString.Text = value
        End Set
    End Property

    Public Property ActiveConnection() As Boolean
        Get
            Return rbActive.Checked
        End Get
        Set(ByVal value As Boolean)
            ' Both buttons are set so the pair always matches the value.
            rbActive.Checked = value : rbPassive.Checked = Not value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If ComputerName = "" Then
            MsgBox("Enter the name of the server computer.", MsgBoxStyle.Exclamation, ccProgramName)
            ' Returning without a DialogResult keeps the dialog open for correction.
            Return
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
