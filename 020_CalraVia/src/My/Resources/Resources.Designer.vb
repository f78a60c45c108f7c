Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The part's resources: the texts and images its forms read.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("CalraVia.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Cancel1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cancel1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Export_3D() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export_3D"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Info() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Info"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Select_File() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Select_File"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SN_ALL() As String
            Get
                Return ResourceManager.GetString("SN_ALL")
            End Get
        End Property

        Friend ReadOnly Property SN_UNSUPPORTED() As String
            Get
                Return ResourceManager.GetString("SN_UNSUPPORTED")
            End Get
        End Property

        Friend ReadOnly Property SN_EXPORTFOLDER() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFOLDER")
            End Get
        End Property

        Friend ReadOnly Property SN_STOPEXPORT() As String
            Get
                Return ResourceManager.GetString("SN_STOPEXPORT")
            End Get
        End Property

        Friend ReadOnly Property SN_PATH() As String
            Get
                Return ResourceManager.GetString("SN_PATH")
            End Get
        End Property

        Friend ReadOnly Property SN_FORMAT() As String
            Get
                Return ResourceManager.GetString("SN_FORMAT")
            End Get
        End Property

        Friend ReadOnly Property SN_STATUS() As String
            Get
                Return ResourceManager.GetString("SN_STATUS")
            End Get
        End Property

    End Module
End Namespace
