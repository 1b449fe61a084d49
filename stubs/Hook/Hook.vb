' Stand-in for the external "Hook" assembly (class Hook.Hook), a global low-level keyboard hook that
' needs user32 SetWindowsHookEx. No hook can be installed here (no P/Invoke under Mono), so this one
' installs nothing: it keeps whether it was installed and declares the KeyDown event the player handles.
Imports System.Windows.Forms

Namespace Hook

    Public Class Hook

        ''' <summary>Raised for a key pressed anywhere in the system while the hook is installed.</summary>
        Public Event KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

        Private _installed As Boolean

        Public Sub InstallHooks()
            _installed = True
        End Sub

        Public Sub RemoveHooks()
            _installed = False
        End Sub

    End Class

End Namespace
