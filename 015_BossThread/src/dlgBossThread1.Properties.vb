Partial Public Class dlgBossThread1

    ''' <summary>Set by the drop when no licence was found; the dialog opens with Apply and OK disabled.</summary>
    Public Property LicenseExpired As Boolean

    ''' <summary>The unit system of the boss (threads per inch on inch pages): picks the presets file.</summary>
    Friend ReadOnly Property EnglishUnit As Boolean
        Get
            Return m_cBossThread IsNot Nothing AndAlso m_cBossThread.EnglishUnit
        End Get
    End Property

End Class
