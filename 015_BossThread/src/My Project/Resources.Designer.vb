Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and images of the boss-thread dialogs.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("BossThread.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MSG_ChamferNone() As String
            Get
                Return ResourceManager.GetString("MSG_ChamferNone")
            End Get
        End Property

        Friend ReadOnly Property MSG_ChamferTop() As String
            Get
                Return ResourceManager.GetString("MSG_ChamferTop")
            End Get
        End Property

        Friend ReadOnly Property MSG_RunOutDiamGreatherThanDiam() As String
            Get
                Return ResourceManager.GetString("MSG_RunOutDiamGreatherThanDiam")
            End Get
        End Property

        Friend ReadOnly Property MSG_WrongValue() As String
            Get
                Return ResourceManager.GetString("MSG_WrongValue")
            End Get
        End Property

        Friend ReadOnly Property MSG_ThreadRight() As String
            Get
                Return ResourceManager.GetString("MSG_ThreadRight")
            End Get
        End Property

        Friend ReadOnly Property MSG_ThreadLeft() As String
            Get
                Return ResourceManager.GetString("MSG_ThreadLeft")
            End Get
        End Property

        Friend ReadOnly Property Warning48() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Warning48"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Run_Out_3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Run_Out_3"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Run_Out_1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Run_Out_1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Run_Ou_ON2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Run_Ou_ON2"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _03_appl_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_03_appl_imp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _02_del_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_02_del_imp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _01_add_imp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_01_add_imp"), System.Drawing.Bitmap)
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
