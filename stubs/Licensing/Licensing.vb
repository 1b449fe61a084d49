' Stand-in for the maker's licensing library ValneRio.Library.Application (its Licensing object
' and licensing dialog), which cannot be had. It stands in for a licence service that always
' refuses: ShowAbout activates nothing, WasiPointActivated and WasiPointDeactivated stay False
' and every count is 0. It holds only the members that 002's frmLicense uses.

Public Class Application
   Public ReadOnly Property Licensing As New LicensingService
End Class

Public Class LicensingService
   Public Property password As String
   Public Property ProductCode As String
   Public Property ProductName As String
   Public Property ProductVersion As String
   Public Property Language As String
   Public Property SplashIcon As String

   ' The keys handed in are kept as they are; nothing checks or changes them.
   Public Property MileLioSchedulersKey As String
   Public Property MileLioPlayersKey As String
   Public Property MileLioDataPointKey As String

   Private _activated As Boolean
   Private _deactivated As Boolean

   Public ReadOnly Property WasiPointActivated As Boolean
      Get
         Return _activated
      End Get
   End Property

   Public ReadOnly Property WasiPointDeactivated As Boolean
      Get
         Return _deactivated
      End Get
   End Property

   ' No key is ever accepted, so no seats are granted.
   Public ReadOnly Property MileLioSchedulers As Integer
      Get
         Return 0
      End Get
   End Property

   Public ReadOnly Property MileLioPlayers As Integer
      Get
         Return 0
      End Get
   End Property

   Public ReadOnly Property MileLioDataPoint As Integer
      Get
         Return 0
      End Get
   End Property

   ''' <summary>
   ''' The licensing dialog. There is no licence service behind it, so nothing is activated or
   ''' deactivated: both flags come back False and IsAbout is left as it is.
   ''' </summary>
   Public Sub ShowAbout(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer,
                        ByVal Language As String, ByVal Caption As String, ByVal ProductTitle As String,
                        ByVal ImageLocation As String, ByRef IsAbout As Boolean, ByRef WasActivated As Boolean,
                        ByRef WasDeactivated As Boolean, ByVal Options As Boolean)
      _activated = False
      _deactivated = False
      WasActivated = _activated
      WasDeactivated = _deactivated
   End Sub
End Class
