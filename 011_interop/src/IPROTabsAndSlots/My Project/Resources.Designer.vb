Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and placeholder images of IPROTabsAndSlots.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("IPROTabsAndSlots.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property SN_BADSELECTION() As String
            Get
                Return ResourceManager.GetString("SN_BADSELECTION")
            End Get
        End Property

        Friend ReadOnly Property SN_NOVALIDEDGE() As String
            Get
                Return ResourceManager.GetString("SN_NOVALIDEDGE")
            End Get
        End Property

        Friend ReadOnly Property SN_EDITTABS() As String
            Get
                Return ResourceManager.GetString("SN_EDITTABS")
            End Get
        End Property

        Friend ReadOnly Property SN_DELETETABS() As String
            Get
                Return ResourceManager.GetString("SN_DELETETABS")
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

    End Module

End Namespace
