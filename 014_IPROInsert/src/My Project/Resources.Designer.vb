Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the insert dialog (images are blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("IPROInsert.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property SN_USERLIBRARY() As String
            Get
                Return ResourceManager.GetString("SN_USERLIBRARY")
            End Get
        End Property

        Friend ReadOnly Property Folder() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FolderErr() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FolderErr"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FolderOpen() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FolderOpen"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HD() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HD"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ICS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ICS"), System.Drawing.Bitmap)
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

        Friend ReadOnly Property application_view_detail() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("application_view_detail"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property application_view_icons() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("application_view_icons"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property application_view_tile() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("application_view_tile"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property attributes_display() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("attributes_display"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
