Namespace My.Resources

    ''' <summary>
    ''' The project's bitmaps (My/Resources.resx, embedded as ValneRio.mileLio.Resources.resources):
    ''' the thumbnail's sound on/off and assignments pictures.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ValneRio.mileLio.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property icardres_dll_mui_I012d_0409() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icardres_dll_mui_I012d_0409"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SoundOff2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SoundOff2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SoundOn2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SoundOn2"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
