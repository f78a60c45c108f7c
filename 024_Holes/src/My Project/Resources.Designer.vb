Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the holes (images are blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Holes.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MSG_AllParts() As String
            Get
                Return ResourceManager.GetString("MSG_AllParts")
            End Get
        End Property

        Friend ReadOnly Property MSG_CounterDeptGreatherThanDepth() As String
            Get
                Return ResourceManager.GetString("MSG_CounterDeptGreatherThanDepth")
            End Get
        End Property

        Friend ReadOnly Property MSG_FinePitch() As String
            Get
                Return ResourceManager.GetString("MSG_FinePitch")
            End Get
        End Property

        Friend ReadOnly Property MSG_ThickPitch() As String
            Get
                Return ResourceManager.GetString("MSG_ThickPitch")
            End Get
        End Property

        Friend ReadOnly Property MSG_ValueMustBeGreatherThanZero() As String
            Get
                Return ResourceManager.GetString("MSG_ValueMustBeGreatherThanZero")
            End Get
        End Property

        Friend ReadOnly Property Filetto() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Filetto"), System.Drawing.Bitmap)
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

        Friend ReadOnly Property TestaIncassSva() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TestaIncassSva"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Warning16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning16"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _01_add_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_01_add_imp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _01_add_imp1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_01_add_imp1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _02_del_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_02_del_imp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _02_del_imp1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_02_del_imp1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _03_appl_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_03_appl_imp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _03_appl_imp1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_03_appl_imp1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel_16"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
