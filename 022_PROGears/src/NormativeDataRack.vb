''' <summary>
''' Holds the reference data for one rack entry: a description, a file name, a material, a
''' configuration code and a density. The constructor trims the four strings once, but the property
''' setters store values as given, so whitespace is removed only from values passed at construction.
''' </summary>
Public Class NormativeDataRack
    Dim m_strDescr, m_strFile, m_strMaterial, m_strCodeConf As String
    Dim m_dDensity As Double
    Public Sub New(ByVal strDescr As String, ByVal strFile As String, ByVal strMat As String, ByVal strCodeConf As String, ByVal dDensity As Double)
        ' Every string argument must be non-Nothing, because Trim is called on each one.
        Me.m_strDescr = strDescr.Trim
        Me.m_strFile = strFile.Trim
        Me.m_strMaterial = strMat.Trim
        Me.m_strCodeConf = strCodeConf.Trim
        Me.m_dDensity = dDensity
    End Sub

    Public Property Description() As String
        Get
            Return Me.m_strDescr
        End Get
        Set(ByVal value As String)
            ' Unlike the constructor, this setter does not trim the value.
            Me.m_strDescr = value
        End Set
    End Property

    Public Property File() As String
        Get
            Return Me.m_strFile
        End Get
        Set(ByVal value As String)
            Me.m_strFile = value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return Me.m_strMaterial
        End Get
        Set(ByVal value As String)
            Me.m_strMaterial = value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            Return Me.m_strCodeConf
        End Get
        Set(ByVal value As String)
            Me.m_strCodeConf = value
        End Set
    End Property
    Public Property Density() As Double
        Get
            Return Me.m_dDensity
        End Get
        Set(ByVal value As Double)
            Me.m_dDensity = value
        End Set
    End Property

    ''' <summary>
    ''' Returns only the description, so anything that shows the object as text shows just that
    ''' field.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.m_strDescr
    End Function
End Class
