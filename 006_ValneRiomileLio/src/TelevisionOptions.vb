' Holds the usable channel range and the channel names so a property grid can edit them. All three
' values live in Public Shared fields, so every instance and the nested ChannelsEditor share one
' copy. ChannelsEditor opens a ChannelEditor dialog seeded with the current range and names. It
' hands back the edited channel collection when the user confirms.
Imports System.Drawing.Design
Imports System.ComponentModel

Public Class TelevisionOptions
    ''' <summary>
    ''' Because these fields are Public and Shared, a change made through any TelevisionOptions
    ''' instance, or by code writing a field directly, is seen everywhere.
    ''' </summary>
    Public Shared _MinimumChannel As Short
    Public Shared _MaximumChannel As Short
    Public Shared _Channels As Collection
    <Category("Channel information"), Description("Minimum channel number that can be used."), _
    DisplayName("Minimum channel"), DesignOnly(False), DefaultValue(""), Bindable(False), _
    Browsable(True), [ReadOnly](False)> _
   Public Property MinimumChannel() As Short
        Get
            Return _MinimumChannel
        End Get
        Set(ByVal Value As Short)
            ' Nothing keeps the minimum at or below MaximumChannel; the two values are stored
            ' independently.
            _MinimumChannel = Value
        End Set
    End Property
    <Category("Channel information"), Description("Maximum channel number that can be used."), _
    DisplayName("Maximum channel"), DesignOnly(False), DefaultValue(""), Bindable(False), _
    Browsable(True), [ReadOnly](False)> _
    Public Property MaximumChannel() As Short
        Get
            Return _MaximumChannel
        End Get
        Set(ByVal Value As Short)
            _MaximumChannel = Value
        End Set
    End Property
    <Category("Channel names"), Description("Give names to your channel numbers."), DesignOnly(False), _
       Browsable(True), Bindable(False), [ReadOnly](False), DefaultValue(""), _
       Editor(GetType(ChannelsEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Channels() As Collection
        Get
            Return _Channels
        End Get
        Set(ByVal Value As Collection)
            _Channels = Value
        End Set
    End Property
    Friend Class ChannelsEditor
        Inherits UITypeEditor

        Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            Return UITypeEditorEditStyle.Modal 'Double-click or click on the dotted box to bring up our interface
        End Function

        Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
            Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
            If editorService Is Nothing Then
                Return Nothing
            Else
                Dim EditData As Collection
                If value Is Nothing Then
                    EditData = Nothing
                Else
                    EditData = CType(value, Collection)
                End If

                Dim EditorForm As New ChannelEditor
                ' The dialog gets the channel range as well as the names. Both are taken from the
                ' Shared fields rather than from the value argument, so the dialog works on the
                ' process-wide settings.
                EditorForm.MinimumChannel = TelevisionOptions._MinimumChannel
                EditorForm.MaximumChannel = TelevisionOptions._MaximumChannel
                EditorForm.Channels = TelevisionOptions._Channels
                ' On OK, value becomes the dialog's collection. Otherwise the incoming value is
                ' returned unchanged.
                If editorService.ShowDialog(EditorForm) = Windows.Forms.DialogResult.OK Then
                    value = EditorForm.Channels
                End If
                ' The form is disposed here because a form shown with ShowDialog is not disposed
                ' when it closes.
                EditorForm.Dispose()

                'Return the value, the value may be unchanged if the user clicked Cancel
                Return value
            End If
        End Function
    End Class

End Class
