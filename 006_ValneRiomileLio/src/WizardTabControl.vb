''' <summary>
''' A TabControl whose pages are the steps of a wizard: with HideTabs the tab strip is hidden
''' and the pages are changed only in code (SelectedIndex), by the wizard's Back/Next buttons.
''' </summary>
Public Class WizardTabControl
    Inherits System.Windows.Forms.TabControl

    Private _hideTabs As Boolean

    Public Property HideTabs() As Boolean
        Get
            Return _hideTabs
        End Get
        Set(ByVal value As Boolean)
            _hideTabs = value
            If value Then
                Appearance = TabAppearance.FlatButtons
                ItemSize = New Size(0, 1)
                SizeMode = TabSizeMode.Fixed
            Else
                Appearance = TabAppearance.Normal
                SizeMode = TabSizeMode.Normal
            End If
        End Set
    End Property

    ' With the strip hidden the user may not switch pages by keyboard either.
    Protected Overrides Sub OnKeyDown(ByVal ke As KeyEventArgs)
        If _hideTabs AndAlso ke.Control AndAlso (ke.KeyCode = Keys.Tab Or ke.KeyCode = Keys.PageUp Or ke.KeyCode = Keys.PageDown) Then
            ke.Handled = True
            Return
        End If
        MyBase.OnKeyDown(ke)
    End Sub
End Class
