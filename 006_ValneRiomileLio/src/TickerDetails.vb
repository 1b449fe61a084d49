' Keeps a ticker and its main form for a loadable component, tracks a loading flag toggled by
' BeginLoad and EndLoad, and picks a default font name when loaded.
Imports ValneRio.MileLio.Server

Public Class TickerDetails

    Public Event Changed()

#Region " EVENTS "

    ''' <summary>
    ''' True from a BeginLoad call until the next EndLoad call.
    ''' </summary>
    Dim _loading As Boolean
    Public Ticker As ValneRio.MileLio.Server.Ticker
    Public ParentObject As ValneRio.mileLio.frmMain

#End Region

#Region " BEGIN LOAD "

    Public Sub BeginLoad()
        _loading = True
    End Sub

#End Region

#Region " END LOAD "

    Public Sub EndLoad()
        _loading = False

    End Sub

#End Region

#Region " FORM LOAD "

    Private Sub TickerDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MyFont As String = Nothing
        Dim ObjFonts As New System.Drawing.Text.InstalledFontCollection()
        Dim MyFamilies() As FontFamily = ObjFonts.Families
        'Look for Arial-- we're effectively setting it as the default
        Dim family As System.Drawing.FontFamily
        For Each family In MyFamilies
            ' The first installed family is the fallback when no Arial exists.
            If MyFont Is Nothing Then MyFont = family.Name
            ' ToUpper makes the Arial match case-insensitive.
            If family.Name.ToUpper = "ARIAL" Then MyFont = family.Name
        Next
        ObjFonts.Dispose()
    End Sub

#End Region

End Class
