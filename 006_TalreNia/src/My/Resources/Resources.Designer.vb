Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The part's resources: the texts and images its forms read.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("TalreNia.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Catagory24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Catagory24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_04() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_04"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NumConfig() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NumConfig"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NumReserve() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NumReserve"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NumSet() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NumSet"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SN_CATEGORY() As String
            Get
                Return ResourceManager.GetString("SN_CATEGORY")
            End Get
        End Property

        Friend ReadOnly Property SN_PROJECTNAME() As String
            Get
                Return ResourceManager.GetString("SN_PROJECTNAME")
            End Get
        End Property

        Friend ReadOnly Property SN_PROJECTNUMBER() As String
            Get
                Return ResourceManager.GetString("SN_PROJECTNUMBER")
            End Get
        End Property

        Friend ReadOnly Property SN_SERIALSFILLCHAR() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSFILLCHAR")
            End Get
        End Property

        Friend ReadOnly Property SN_SERIALSLENGTH() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSLENGTH")
            End Get
        End Property

        Friend ReadOnly Property SN_SERIALSNAME() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSNAME")
            End Get
        End Property

        Friend ReadOnly Property SN_SERIALSSTART() As String
            Get
                Return ResourceManager.GetString("SN_SERIALSSTART")
            End Get
        End Property

        Friend ReadOnly Property SN_SERIAL_POSTFIX() As String
            Get
                Return ResourceManager.GetString("SN_SERIAL_POSTFIX")
            End Get
        End Property

        Friend ReadOnly Property SN_SERIAL_PREFIX() As String
            Get
                Return ResourceManager.GetString("SN_SERIAL_PREFIX")
            End Get
        End Property

        Friend ReadOnly Property SN_WOULDYOUSAVECHANGES() As String
            Get
                Return ResourceManager.GetString("SN_WOULDYOUSAVECHANGES")
            End Get
        End Property

    End Module

End Namespace
