Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the part (images are blank placeholders), also linked by 010, 016 and 026; each part's own in its Resources.Part.vb (010's and 026's rings' texts in 010's Resources.Rings.vb).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager(GetType(Resources).Assembly.GetName().Name & ".Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_LENGTH() As String
            Get
                Return ResourceManager.GetString("CUSTOM_LENGTH")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_MEASURE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MEASURE")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_NORME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NORME")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE")
            End Get
        End Property

        Friend ReadOnly Property MSG_INIT_ERROR() As String
            Get
                Return ResourceManager.GetString("MSG_INIT_ERROR")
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

        Friend ReadOnly Property EditTable() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditTable"), System.Drawing.Bitmap)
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

        Friend ReadOnly Property IpMech_02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_02"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Warning48() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning48"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
