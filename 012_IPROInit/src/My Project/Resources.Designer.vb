Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The splash screens' background images (blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("IPROInit.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property SplashIPRO2018() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SplashIPRO2018"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Splash_ICMech_2018() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Splash_ICMech_2018"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SplashICVellavik2018() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SplashICVellavik2018"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
