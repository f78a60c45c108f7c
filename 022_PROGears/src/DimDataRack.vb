''' <summary>
''' Classe usata per modelizzare i dati che sono relativi ad una componente cremagliera
''' </summary>
Public Class DimDataRack
    Dim m_dB, m_dH As Double
    ''' <summary>
    ''' Takes width before height, while ToString shows height first.
    ''' </summary>
    Public Sub New(ByVal dB As Double, ByVal dH As Double)
        Me.m_dB = dB
        Me.m_dH = dH
    End Sub
    Public Property H() As Double
        Get
            Return Me.m_dH
        End Get
        Set(ByVal value As Double)
            Me.m_dH = value
        End Set
    End Property

    Public Property B() As Double
        Get
            Return Me.m_dB
        End Get
        Set(ByVal value As Double)
            Me.m_dB = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' CStr follows the current culture, so H 12.5 and B 20 show as "12,5 X 20" under an
        ' Italian locale.
        Return CStr(Me.m_dH) & " X " & CStr(Me.m_dB)
    End Function

End Class
