''' <summary>
''' Build-specific settings: web addresses for update checks and help, the language code, and
''' switches for the About screen's image and its order, activate and unlock buttons.
''' </summary>
Friend Module modVersionSpecific

    Public ccCheckForUpdatesURL As String = "http://www.ValneRio.example/users/versioncheck.aspx"
    Public ccLanguage As String = "EN"

    Public ccOEMWebsiteURL As String = "http://www.ValneRio.example"
    Public ccOEMWebsiteHelpURL As String = "http://www.ValneRio.example/support"

    Public ccOEMAboutImage As String
    Public ccOEMAboutDisableOrderButton As Boolean
    Public ccOEMAboutDisableActivateButton As Boolean
    Public ccOEMAboutDisableUnlockButton As Boolean


End Module
