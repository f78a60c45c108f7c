Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the groove dialogs.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LanteVo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MSG_SCENENOTINMM() As String
            Get
                Return ResourceManager.GetString("MSG_SCENENOTINMM")
            End Get
        End Property

        Friend ReadOnly Property CounterPart() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CounterPart"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CounterPart_Inner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CounterPart_Inner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaAB() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaAB"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaAB_Inner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaAB_Inner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaE() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaE"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaE_Inner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaE_Inner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property formaF() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("formaF"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property formaF_Inner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("formaF_Inner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaG() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaG"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaG_Inner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaG_Inner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaH() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaH"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FormaH_Inner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FormaH_Inner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Warning48() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning48"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_03() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_03"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_04() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_04"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_05() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_05"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_06() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_06"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
