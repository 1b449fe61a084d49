''' <summary>
''' The About box of the ribbon's About command: program, version and company, and the OEM
''' picture (modVersionSpecific.ccOEMAboutImage, a file path) when one is set.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lays out the About box in code: an optional picture on top, then a label and one OK button
    ''' placed from the final height.
    ''' </summary>
    Public Sub New()
        Text = "About " & ccProgramName
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 170)
        Dim top As Integer = 12
        ' With a readable image the picture takes the top 80 pixels, the label moves to y 100 and
        ' the form grows from 170 to 258.
        If ccOEMAboutImage <> "" AndAlso IO.File.Exists(ccOEMAboutImage) Then
            Dim pb As New PictureBox
            pb.Image = Image.FromFile(ccOEMAboutImage) : pb.SizeMode = PictureBoxSizeMode.Zoom
            pb.SetBounds(12, 12, 336, 80)
            Controls.Add(pb)
            top = 100
            ClientSize = New Size(360, 258)
        End If
        Dim lbl As New Label
        lbl.AutoSize = False
        lbl.Text = ccProgramName & vbCrLf & _
            "Version " & Application.ProductVersion & vbCrLf & vbCrLf & _
            ccProgramGroupName & " by " & ccProgramCompany & vbCrLf & ccOEMWebsiteURL
        lbl.SetBounds(12, top, 336, 110)
        Dim ok As New Button
        ok.Text = "OK" : ok.DialogResult = DialogResult.OK
        ' This gives y 133 without the picture and 221 with it.
        ok.SetBounds(273, ClientSize.Height - 37, 75, 25)
        Controls.AddRange(New Control() {lbl, ok})
        ' OK is both accept and cancel, so Enter and Esc both close the box.
        AcceptButton = ok : CancelButton = ok
    End Sub
End Class
