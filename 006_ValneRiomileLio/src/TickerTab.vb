''' <summary>
''' Document tab of one ticker with a running preview (TickerDetails and its ucfTicker) that
''' follows the edits made in the property grid. The default kind of ticker tab.
''' </summary>
Public Class TickerTab
    Inherits TickerTabNoPreview

    Private _details As TickerDetails
    Private _preview As ucfTicker

    ''' <summary>Builds the preview once, then shows the ticker's current text and style in it.</summary>
    Public Sub GetPreview()
        If _preview Is Nothing Then
            Try
                _details = New TickerDetails
                _details.Ticker = _ticker
                _details.ParentObject = ParentObject
                _details.Dock = DockStyle.Top
                Controls.Add(_details)
                _preview = _details.UcfTicker1
            Catch ex As Exception
                ' TickerDetails' designer makes a WPF animation, which needs WPF's assemblies.
                _preview = New ucfTicker
                _preview.Dock = DockStyle.Top
                Controls.Add(_preview)
            End Try
        End If
        Dim t As Server.Ticker = Ticker
        Dim s As String
        Try
            If t.Mode = Server.TickerDisplayMode.Database Then
                s = GetDatabaseTickerText(t.Name, t.Database, t.DataObject, t.DataField, t.RecordSeparator)
            Else
                s = GetFixedTickerText(OneLineText(t.Text))
            End If
        Catch ex As Exception
            s = ex.Message
        End Try
        With _preview
            .Background = t.BackColor
            .ForeGround = t.FontColor
            .FontFamily = t.Font
            .FontSize = t.Size
            .Speed = t.Speed
            .Direction = t.Direction
            .TickerLocation = t.Location
            .TickerText = s
            .Height = CInt(t.Size) + 10
        End With
    End Sub

    Protected Overrides Sub _properties_Changed()
        MyBase._properties_Changed()
        GetPreview()
    End Sub
End Class
