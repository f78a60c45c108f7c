Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the gears (images are blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PROGears.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_HEIGHT() As String
            Get
                Return ResourceManager.GetString("CUSTOM_HEIGHT")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_LCHAIN() As String
            Get
                Return ResourceManager.GetString("CUSTOM_LCHAIN")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_LENGTH() As String
            Get
                Return ResourceManager.GetString("CUSTOM_LENGTH")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_MATERIAL() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MATERIAL")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_MODULUS() As String
            Get
                Return ResourceManager.GetString("CUSTOM_MODULUS")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_ODIAM() As String
            Get
                Return ResourceManager.GetString("CUSTOM_ODIAM")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_PCHAIN() As String
            Get
                Return ResourceManager.GetString("CUSTOM_PCHAIN")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_PDIAM() As String
            Get
                Return ResourceManager.GetString("CUSTOM_PDIAM")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_PHEIGHT() As String
            Get
                Return ResourceManager.GetString("CUSTOM_PHEIGHT")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_TEETH() As String
            Get
                Return ResourceManager.GetString("CUSTOM_TEETH")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_THICKNESS() As String
            Get
                Return ResourceManager.GetString("CUSTOM_THICKNESS")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_TYPE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_TYPE")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE")
            End Get
        End Property

        Friend ReadOnly Property MSG_NOTEQUALMODULUS() As String
            Get
                Return ResourceManager.GetString("MSG_NOTEQUALMODULUS")
            End Get
        End Property

        Friend ReadOnly Property SN_GEARNOTFOUND() As String
            Get
                Return ResourceManager.GetString("SN_GEARNOTFOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_NAME1() As String
            Get
                Return ResourceManager.GetString("SN_NAME1")
            End Get
        End Property

        Friend ReadOnly Property SN_NAME2() As String
            Get
                Return ResourceManager.GetString("SN_NAME2")
            End Get
        End Property

        Friend ReadOnly Property SN_NAME3() As String
            Get
                Return ResourceManager.GetString("SN_NAME3")
            End Get
        End Property

        Friend ReadOnly Property SN_NAME4() As String
            Get
                Return ResourceManager.GetString("SN_NAME4")
            End Get
        End Property

        Friend ReadOnly Property SN_NAME5() As String
            Get
                Return ResourceManager.GetString("SN_NAME5")
            End Get
        End Property

        Friend ReadOnly Property SN_NOVALIDSELECTION() As String
            Get
                Return ResourceManager.GetString("SN_NOVALIDSELECTION")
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

        Friend ReadOnly Property SN_SELECTION() As String
            Get
                Return ResourceManager.GetString("SN_SELECTION")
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

        Friend ReadOnly Property IpMechNext() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMechNext"), System.Drawing.Bitmap)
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

        Friend ReadOnly Property cinghie_00() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cinghie_00"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cinghie_01() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cinghie_01"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cinghie_02() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cinghie_02"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property coppieconiche() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("coppieconiche"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property corona01() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("corona01"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cremagliere() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cremagliere"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exclamation() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exclamation"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ghisa() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ghisa"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property puleggia() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("puleggia"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
