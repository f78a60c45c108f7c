Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the steel profiles (images are blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SelreZo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_CUTTYPE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_CUTTYPE")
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

        Friend ReadOnly Property ORIENT_0() As String
            Get
                Return ResourceManager.GetString("ORIENT_0")
            End Get
        End Property

        Friend ReadOnly Property ORIENT_1() As String
            Get
                Return ResourceManager.GetString("ORIENT_1")
            End Get
        End Property

        Friend ReadOnly Property ORIENT_2() As String
            Get
                Return ResourceManager.GetString("ORIENT_2")
            End Get
        End Property

        Friend ReadOnly Property ORIENT_3() As String
            Get
                Return ResourceManager.GetString("ORIENT_3")
            End Get
        End Property

        Friend ReadOnly Property SN_ELEMENT_NOT_FOUND() As String
            Get
                Return ResourceManager.GetString("SN_ELEMENT_NOT_FOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_GROUP_NOT_FOUND() As String
            Get
                Return ResourceManager.GetString("SN_GROUP_NOT_FOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_NOTVALIDELEMENT() As String
            Get
                Return ResourceManager.GetString("SN_NOTVALIDELEMENT")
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

        Friend ReadOnly Property PreviewNotFound() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PreviewNotFound"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PreviewNotFoundPL() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PreviewNotFoundPL"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tb04b_wizard() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tb04b_wizard"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EndCut() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EndCut"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Settings() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings"), System.Drawing.Bitmap)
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

        Friend ReadOnly Property attributes_display() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("attributes_display"), System.Drawing.Bitmap)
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

        Friend ReadOnly Property bullet_go() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bullet_go"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Top2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Top2"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Top1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Top1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Top() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Top"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
