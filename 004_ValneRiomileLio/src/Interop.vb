Namespace Interop

    ''' <summary>
    ''' The user32 window functions the player uses to find and move other programs' windows (the
    ''' taskbar, the Start button, PowerPoint's slide show).
    ''' </summary>
    Public Module modWin32

        Public Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

        ''' <summary>
        ''' FindWindow looked up by window title only (the class name passed as Nothing).
        ''' </summary>
        Public Declare Function FindWindowString Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

        Public Declare Function SetWindowPos Lib "user32" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As UInteger) As Boolean

    End Module

End Namespace
