Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The images the sale screens show, from Resources.resx.</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Atendimento.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LogoPictureBox_Image() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LogoPictureBox_Image"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancela() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancela"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property det1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("det1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property posicao1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("posicao1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tubo1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tubo1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
