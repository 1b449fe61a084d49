''' <summary>
''' Document tab of one ticker, shown when the config key PreviewTicker turns the preview off:
''' its settings are edited in the side property grid (TickerProperties) and saved to the server
''' with EditTicker. Works like PlayerTab: every edit marks the tab modified.
''' </summary>
Public Class TickerTabNoPreview
    Inherits System.Windows.Forms.TabPage

    ''' <summary>
    ''' Keeps the server's ticker in _ticker and a TickerProperties copy in _properties for the
    ''' grid. The Ticker getter copies the grid's values back into _ticker, so Save sends the edits
    ''' through EditTicker and then clears Modified. Modified drives the caption's " *" and
    ''' frmMain's save commands, and Enter and Leave set those commands again so they show the
    ''' active tab's state. Server and ParentObject must be set before the tab is entered or saved,
    ''' and Ticker must be set before ShowProperties or Modified is used.
    ''' </summary>
    Public Server As Server
    Public ParentObject As frmMain
    Protected _ticker As Server.Ticker
    Protected WithEvents _properties As TickerProperties
    Private _isModified As Boolean = False
    Private _ModifiedWarningShown As Boolean = False

    ''' <summary>The ticker with the grid's edits copied in.</summary>
    Public Property Ticker() As Server.Ticker
        Get
            ' Before Ticker is first set there is no grid object, and the getter returns _ticker
            ' unchanged.
            If _properties IsNot Nothing Then
                With _properties
                    _ticker.Name = .Name : _ticker.Description = .Description : _ticker.Mode = .Mode
                    ' The grid's Text is a MultiLineString, so its Value holds the plain string.
                    _ticker.Text = .Text.Value : _ticker.BackColor = .BackColor : _ticker.FontColor = .FontColor
                    _ticker.Font = .Font : _ticker.Location = .Location : _ticker.Size = .Size
                    _ticker.Speed = .Speed : _ticker.Direction = .Direction : _ticker.Database = .Database
                    _ticker.DataObject = .DataObject : _ticker.DataField = .DataField
                    _ticker.RecordSeparator = .RecordSeparator : _ticker.RefreshRate = .RefreshRate
                End With
            End If
            Return _ticker
        End Get
        Set(ByVal value As Server.Ticker)
            _ticker = value
            Me.Text = "Ticker " & value.Name
            ' Each assignment makes a new grid object, and WithEvents moves the Changed handler to
            ' it. Setting _isModified directly, not Modified, shows no warning and leaves the save
            ' commands alone.
            _properties = New TickerProperties(value)
            _isModified = False
        End Set
    End Property

    Public Sub ShowProperties()
        ParentObject.PropertyGrid1.SelectedObject = _properties
    End Sub

    Protected Overridable Sub _properties_Changed() Handles _properties.Changed
        Modified = True
    End Sub

    Public Property Modified() As Boolean
        Get
            Return _isModified
        End Get
        Set(ByVal value As Boolean)
            _isModified = value
            If _isModified = False Then
                Me.Text = "Ticker " & _ticker.Name
            Else
                Me.Text = "Ticker " & _ticker.Name & " *"
                ' The warning shows at most once per tab. Ticking its box clears the shared
                ' _ShowWarningTickerModified, so other tabs skip it as well.
                If Not _ModifiedWarningShown And _ShowWarningTickerModified Then
                    Using Form As New frmWarningTickerModified
                        _ModifiedWarningShown = True
                        Form.ShowDialog()
                        If Form.chbDoNotShow.Checked Then _ShowWarningTickerModified = False
                    End Using
                End If
            End If
            ParentObject.DropDownCommandSave.Enabled = _isModified
            ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        End Set
    End Property

    Public Sub Save()
        ' Reads the Ticker property, not _ticker, so the grid's edits are copied in first. If
        ' EditTicker throws, the tab stays modified.
        Server.EditTicker(_clientid, Ticker)
        Modified = False
    End Sub

    Private Sub TickerTab_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Enter
        ParentObject.DropDownCommandSave.Enabled = _isModified
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = True
    End Sub

    Private Sub TickerTab_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Leave
        ' Leave disables the commands so that the next tab's Enter sets its own state.
        ParentObject.DropDownCommandSave.Enabled = False
        ParentObject.QATBSave.Enabled = ParentObject.DropDownCommandSave.Enabled
        ParentObject.DropDownCommandClose.Enabled = False
    End Sub
End Class
