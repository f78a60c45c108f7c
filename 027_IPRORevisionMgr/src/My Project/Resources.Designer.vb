Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts of the revision manager and the titles of the custom properties it publishes.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("IPRORevisionMgr.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property REV_SN_DELETEREVISION() As String
            Get
                Return ResourceManager.GetString("REV_SN_DELETEREVISION")
            End Get
        End Property

        Friend ReadOnly Property REV_SN_DELETEREVISIONS() As String
            Get
                Return ResourceManager.GetString("REV_SN_DELETEREVISIONS")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_ACTIVE() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_ACTIVE")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_DESCR() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_DESCR")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_NOTE() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_NOTE")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_DATE() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_DATE")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_USER() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_USER")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_ACTIVEDESCR() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_ACTIVEDESCR")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_ACTIVEDATE() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_ACTIVEDATE")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_ACTIVENOTE() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_ACTIVENOTE")
            End Get
        End Property

        Friend ReadOnly Property REV_CUSTOM_TITLEREV_ACTIVEUSER() As String
            Get
                Return ResourceManager.GetString("REV_CUSTOM_TITLEREV_ACTIVEUSER")
            End Get
        End Property

        Friend ReadOnly Property SN_EMPTY_VALUE_FOR_CUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_EMPTY_VALUE_FOR_CUSTOM")
            End Get
        End Property

    End Module

End Namespace
