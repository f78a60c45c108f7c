Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the library components (images are blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MelneTo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE")
            End Get
        End Property

        Friend ReadOnly Property SN_BAD_SELECTION() As String
            Get
                Return ResourceManager.GetString("SN_BAD_SELECTION")
            End Get
        End Property

        Friend ReadOnly Property SN_PARAMETERS() As String
            Get
                Return ResourceManager.GetString("SN_PARAMETERS")
            End Get
        End Property

        Friend ReadOnly Property SN_VALUES() As String
            Get
                Return ResourceManager.GetString("SN_VALUES")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_AUTO() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_AUTO")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM1() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM1")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM2() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM2")
            End Get
        End Property

        Friend ReadOnly Property SN_UNITICHES() As String
            Get
                Return ResourceManager.GetString("SN_UNITICHES")
            End Get
        End Property

        Friend ReadOnly Property SN_UNITMM() As String
            Get
                Return ResourceManager.GetString("SN_UNITMM")
            End Get
        End Property

        Friend ReadOnly Property EditTable() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditTable"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_02"), System.Drawing.Bitmap)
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

        Friend ReadOnly Property Settings() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property injection() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("injection"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
