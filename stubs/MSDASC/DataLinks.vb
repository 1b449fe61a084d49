' Stand-in for the MSDASC COM library (OLE DB Service Component, the "Data Link Properties"
' dialog): DataLinks.PromptEdit lets the user edit the connection string of a connection object
' (ADODB.Connection) in a plain input dialog.
Imports System.Drawing
Imports System.Windows.Forms

Namespace MSDASC

    Public Class DataLinks

        ''' <summary>
        ''' Shows the connection string of connection for editing. On OK the edited string is
        ''' written back to connection.ConnectionString and True is returned; on Cancel the
        ''' connection is left as it was and False is returned.
        ''' </summary>
        Public Function PromptEdit(ByRef connection As Object) As Boolean
            Using f As New Form, tb As New TextBox, ok As New Button, cancel As New Button, lbl As New Label
                f.Text = "Data Link Properties"
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.StartPosition = FormStartPosition.CenterParent
                f.MinimizeBox = False
                f.MaximizeBox = False
                f.ShowInTaskbar = False
                f.ClientSize = New Size(460, 150)
                lbl.Text = "Connection string (for example Provider=Microsoft.Jet.OLEDB.4.0;Data Source=C:\data.mdb):"
                lbl.SetBounds(10, 8, 440, 30)
                tb.Multiline = True
                tb.ScrollBars = ScrollBars.Vertical
                tb.SetBounds(10, 40, 440, 66)
                tb.Text = CStr(connection.ConnectionString)
                ok.Text = "OK"
                ok.DialogResult = DialogResult.OK
                ok.SetBounds(290, 115, 75, 25)
                cancel.Text = "Cancel"
                cancel.DialogResult = DialogResult.Cancel
                cancel.SetBounds(375, 115, 75, 25)
                f.Controls.AddRange(New Control() {lbl, tb, ok, cancel})
                f.AcceptButton = ok
                f.CancelButton = cancel
                If f.ShowDialog() <> DialogResult.OK Then Return False
                connection.ConnectionString = tb.Text.Trim()
                Return True
            End Using
        End Function

    End Class

End Namespace
