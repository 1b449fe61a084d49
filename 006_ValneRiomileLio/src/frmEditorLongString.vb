''' <summary>
''' The dialog behind the ticker's Text property in the grid: a multi-line text box. Edit
''' returns the edited text on OK and the value passed in on Cancel.
''' </summary>
Public Class frmEditorLongString
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Edit is the only entry point. It fills the text box from the MultiLineString's Value and
    ''' wraps the result in a new MultiLineString only on OK. On any other result the same object
    ''' that was passed in comes back.
    ''' </summary>
    Friend txtValue As New TextBox

    Public Sub New()
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(480, 300)
        ' AcceptsReturn, and no AcceptButton on the form, let Enter insert a line break instead of
        ' closing.
        txtValue.Multiline = True : txtValue.AcceptsReturn = True : txtValue.WordWrap = True
        txtValue.ScrollBars = ScrollBars.Vertical
        txtValue.SetBounds(12, 12, 456, 240)
        txtValue.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Dim ok As New Button, cancel As New Button
        ok.Text = "OK" : ok.DialogResult = DialogResult.OK : ok.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cancel.Text = "Cancel" : cancel.DialogResult = DialogResult.Cancel : cancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ok.SetBounds(312, 263, 75, 25) : cancel.SetBounds(393, 263, 75, 25)
        CancelButton = cancel
        Controls.AddRange(New Control() {txtValue, ok, cancel})
    End Sub

    Public Shared Function Edit(ByVal value As TickerProperties.MultiLineString, ByVal caption As String) As TickerProperties.MultiLineString
        Using f As New frmEditorLongString
            f.Text = caption
            f.txtValue.Text = value.Value
            ' The Return inside Using still disposes the form.
            If f.ShowDialog() = DialogResult.OK Then Return New TickerProperties.MultiLineString(f.txtValue.Text)
        End Using
        ' Cancel or closing the window reaches this line and returns the caller's object
        ' unchanged.
        Return value
    End Function
End Class
