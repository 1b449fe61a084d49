''' <summary>
''' Holds two process-wide flags, both false until other code sets them.
''' </summary>
Public Module modPowerPointSpecific
    Public WithPowerPointViewer As Boolean = False
    Public WithPowerPoint200020002 As Boolean = False
End Module
