''' <summary>
''' Fills a license summary for the client in _clientid when the form loads, reading each value from
''' the Server object, which the caller sets beforehand.
''' </summary>
Public Class frmLicenses

    Public Server As Global.ValneRio.MileLio.Server

    Private Sub frmLicenses_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any failing statement, such as an unreadable icon or a Server call, is skipped and
        ' loading continues, so a field may keep its designer text.
        On Error Resume Next
        Dim sLoc As String
        
        sLoc = Reflection.Assembly.GetExecutingAssembly.Location()
        ' The icon is looked for in the executable's own folder.
        sLoc = IO.Path.GetDirectoryName(sLoc) & "\" & "icon.ico"
        If IO.File.Exists(sLoc) Then
            Me.Icon = New System.Drawing.Icon(sLoc)
        End If

        GroupBox1.Text = "Current " & ccProgramGroupName & " license information"
        chkIsDemo.Text = ""
        chkLicensed.Text = ""
        lblIsDemo.Text = "This installation is a trial installation with limited functionality."
        lblLicensed.Text = "This installation is fully licensed."
        lblEndDate.Text = "This license expires on:"
        lblMaxSchedulers.Text = "Maximum number of Scheduler applications that can connect:"
        lblMaxPlayers.Text = "Maximum number of Player applications that can connect:"

        chkIsDemo.Checked = Server.IsDemo(_clientid)
        chkLicensed.Checked = Server.IsLicensed(_clientid)

        ' The date 12/31/9999 is shown as a license with no expiry.
        If Server.EndDate(_clientid) = #12/31/9999# Then
            txtEndDate.Text = "Never"
        Else
            txtEndDate.Text = CStr(Server.EndDate(_clientid))
        End If

        txtMaxSchedulers.Text = CStr(Server.MaxSchedulers(_clientid))
        txtMaxPlayers.Text = CStr(Server.MaxPlayers(_clientid))


        btnActivate.Enabled = True
        ' Deactivation is offered only for a licensed installation, while activation stays
        ' available.
        btnDeactivate.Enabled = Server.IsLicensed(_clientid)

    End Sub

End Class
