Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts IPRODrill shows while it drills.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("IPRODrill.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property SN_ACISPARTFOUND() As String
            Get
                Return ResourceManager.GetString("SN_ACISPARTFOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_APPLYHOLES() As String
            Get
                Return ResourceManager.GetString("SN_APPLYHOLES")
            End Get
        End Property

        Friend ReadOnly Property SN_BADSELECTION() As String
            Get
                Return ResourceManager.GetString("SN_BADSELECTION")
            End Get
        End Property

        Friend ReadOnly Property SN_CLOSE() As String
            Get
                Return ResourceManager.GetString("SN_CLOSE")
            End Get
        End Property

        Friend ReadOnly Property SN_DRILLNOTFOUND() As String
            Get
                Return ResourceManager.GetString("SN_DRILLNOTFOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_SEARCHDRILLS() As String
            Get
                Return ResourceManager.GetString("SN_SEARCHDRILLS")
            End Get
        End Property

    End Module

End Namespace
