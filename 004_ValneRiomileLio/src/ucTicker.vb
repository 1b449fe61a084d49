Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The WPF part of the ticker strip, hosted by ucfTicker in an ElementHost. It holds one line of
''' text, Ticker, on a canvas, so the text keeps its full width however narrow the strip is. The
''' text moves by its TranslateTransform, which the scrolling storyboard finds by the name
''' "TickerTransform" in the text block's own name scope.
''' </summary>
Public Class ucTicker
    Inherits System.Windows.Controls.UserControl

    Public ReadOnly Ticker As New TextBlock

    Public Sub New()
        Dim transform As New TranslateTransform
        Ticker.TextWrapping = TextWrapping.NoWrap
        Ticker.RenderTransform = transform
        NameScope.SetNameScope(Ticker, New NameScope)
        Ticker.RegisterName("TickerTransform", transform)
        Dim strip As New Canvas
        strip.Children.Add(Ticker)
        Content = strip
    End Sub

End Class
