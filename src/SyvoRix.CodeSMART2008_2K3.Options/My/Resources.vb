Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images that the panes' designers name. The product's images are not in the repository:
    ''' Resources.resx points them at 059's plain image.
    ''' </summary>
    Friend Module Resources

        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("SyvoRix.CodeSMART2008_2K3.Options.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property _07__keyboard_shortcuts() As System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("_07__keyboard_shortcuts"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
