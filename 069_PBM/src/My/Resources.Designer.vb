Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The images the benefit screens show, from Resources.resx.</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PBM.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ePharma() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ePharma"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FarmaPop() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FarmaPop"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
