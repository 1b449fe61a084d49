''' <summary>
''' A dialog with a two-column grid, a key per row (read-only) and its value: the base of the
''' editors that the server and television option grids open for their collections.
''' </summary>
Public Class KeyValueGridEditor
    Inherits System.Windows.Forms.Form

    Protected Grid As New DataGridView

    Protected Sub New(ByVal caption As String, ByVal keyHeader As String, ByVal valueHeader As String)
        Text = caption
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 360)
        Grid.SetBounds(12, 12, 396, 300)
        Grid.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Grid.AllowUserToAddRows = False : Grid.AllowUserToDeleteRows = False
        Grid.RowHeadersVisible = False
        Grid.Columns.Add("Key", keyHeader) : Grid.Columns.Add("Value", valueHeader)
        Grid.Columns(0).ReadOnly = True : Grid.Columns(0).Width = 90
        Grid.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Dim ok As New Button, cancel As New Button
        ok.Text = "OK" : ok.DialogResult = DialogResult.OK : ok.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        cancel.Text = "Cancel" : cancel.DialogResult = DialogResult.Cancel : cancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        ok.SetBounds(252, 323, 75, 25) : cancel.SetBounds(333, 323, 75, 25)
        AcceptButton = ok : CancelButton = cancel
        Controls.AddRange(New Control() {Grid, ok, cancel})
    End Sub

    ''' <summary>One row per key, its value taken from the collection when it holds that key.</summary>
    Protected Sub FillRows(ByVal keys As IEnumerable, ByVal values As Collection)
        Grid.Rows.Clear()
        For Each k As Object In keys
            Dim v As Object = Nothing
            If values IsNot Nothing AndAlso values.Contains(CStr(k)) Then v = values(CStr(k))
            Grid.Rows.Add(k, v)
        Next
    End Sub

    ''' <summary>The rows as a collection keyed by the key column's text (empty values as "").</summary>
    Protected Function ReadRows() As Collection
        Grid.EndEdit()
        Dim c As New Collection
        For Each r As DataGridViewRow In Grid.Rows
            c.Add(CStr(r.Cells(1).Value) & "", CStr(r.Cells(0).Value))
        Next
        Return c
    End Function
End Class

''' <summary>
''' Edits the network drives the server maps: one row per letter C to Z with its UNC path,
''' returned keyed by the letter, as frmMain saves them ("Mapped Network Drive X").
''' </summary>
Public Class MappedDriveEditor
    Inherits KeyValueGridEditor

    Public Sub New()
        MyBase.New("Mapped network drives", "Drive", "Network path")
    End Sub

    Public Property MappedDrives() As Collection
        Get
            Return ReadRows()
        End Get
        Set(ByVal value As Collection)
            Dim letters As New ArrayList
            For cc As Integer = 67 To 90
                letters.Add(Chr(cc))
            Next
            FillRows(letters, value)
        End Set
    End Property
End Class
