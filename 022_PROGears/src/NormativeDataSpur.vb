''' <summary>
''' Carries one normative record of five values: description, normative file, material,
''' configuration code and density. The constructor trims the text values once, the read/write
''' properties then expose them unchanged, and ToString yields the description as the object's
''' display text.
''' </summary>
Public Class NormativeDataSpur

#Region "Variabili"
    Private m_strDescr As String 'Codice di progetto del manufacturer
    Private m_strFile As String ' File della normativa (CM4)
    Private m_strMaterial As String
    Private m_strCodeConf As String
    Private m_dDensity As Double
#End Region

#Region "Costruttore"

    ''' <summary>
    ''' Every string argument must be non-Nothing, because Trim is called on each; surrounding
    ''' spaces are removed here only.
    ''' </summary>
    Public Sub New(strDescr As String, strFile As String, strMat As String, _
                   strCodeConf As String, dDensity As Double)
        m_strDescr = strDescr.Trim
        m_strFile = strFile.Trim
        m_strMaterial = strMat.Trim
        m_strCodeConf = strCodeConf.Trim
        m_dDensity = dDensity
    End Sub

#End Region

#Region "Proprietà"
    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal value As String)
            ' Setters store values as given, so text assigned after construction is not trimmed.
            m_strDescr = value
        End Set
    End Property

    Public Property File() As String
        Get
            Return m_strFile
        End Get
        Set(ByVal value As String)
            m_strFile = value
        End Set
    End Property

    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal value As String)
            m_strMaterial = value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            Return m_strCodeConf
        End Get
        Set(ByVal value As String)
            m_strCodeConf = value
        End Set
    End Property

    Public Property Density() As Double
        Get
            Return m_dDensity
        End Get
        Set(ByVal value As Double)
            m_dDensity = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returning the description means any string conversion of the object, such as listing it in a
    ''' control, shows that text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strDescr
    End Function

End Class
