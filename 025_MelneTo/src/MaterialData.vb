''' <summary>
''' Holds one material's name, density and texture. The constructor trims both strings, which is not
''' done by the setters, and ToString yields only the name.
''' </summary>
Public Class MaterialData

#Region "Attributes"

    Private m_strName As String
    Private m_dDensity As Double
    Private m_strTexture As String

#End Region

#Region "Constructor"

    Public Sub New(ByVal strName As String, _
                   ByVal dDensity As Double, _
                   ByVal strTexture As String)

        ' Trim on a Nothing argument throws a NullReferenceException here.
        m_strName = strName.Trim()
        ' Density is stored as given, with no range check, so zero or negative values are
        ' accepted.
        m_dDensity = dDensity
        m_strTexture = strTexture.Trim()

    End Sub

#End Region

#Region "Properties"

    Public Property Name() As String
        Get
            Return Me.m_strName
        End Get
        Set(ByVal value As String)
            Me.m_strName = value
        End Set
    End Property

    Public Property Density() As Double
        Get
            Return Me.m_dDensity
        End Get
        Set(ByVal value As Double)
            ' The setter also accepts any Double, including NaN or infinity.
            Me.m_dDensity = value
        End Set
    End Property

    Public Property Texture() As String
        Get
            Return Me.m_strTexture
        End Get
        Set(ByVal value As String)
            Me.m_strTexture = value
        End Set
    End Property

#End Region

#Region "Method"

    Public Overrides Function ToString() As String
        Return m_strName
    End Function

#End Region

End Class
