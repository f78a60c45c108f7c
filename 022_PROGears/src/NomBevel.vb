''' <summary>
''' Holds two kinds of plain bevel data records, each filled from constructor arguments and then
''' read or changed through properties. Neither class computes or validates anything: density,
''' format and ratio are stored as given. Both override ToString to return the description, so that
''' text stands for a record wherever it is converted to a string.
''' </summary>
Public Class NormativeDataBevel
    Private m_strDescr As String
    Private m_strFile As String
    Private m_strMaterial As String
    Private m_strCodeConf As String
    Private m_dDensity As Double
    Private m_iDinFormat As Integer
    ''' <summary>
    ''' Trims surrounding whitespace from every string argument, so " Steel " is stored as "Steel";
    ''' a Nothing string raises a NullReferenceException at its Trim call.
    ''' </summary>
    Public Sub New(ByVal strDescr As String, _
                   ByVal strFile As String, _
                   ByVal strMat As String, _
                   ByVal strCodeConf As String, _
                   ByVal dDensity As Double, _
                   ByVal iDinFormat As Integer)

        m_strDescr = strDescr.Trim
        m_strFile = strFile.Trim
        m_strMaterial = strMat.Trim
        m_strCodeConf = strCodeConf.Trim
        m_dDensity = dDensity
        m_iDinFormat = iDinFormat
    End Sub
    Public Property Description As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal strDescr As String)
            ' Setters store the value as passed, without the trimming the constructor applies.
            m_strDescr = strDescr
        End Set
    End Property
    Public Property File As String
        Get
            Return m_strFile
        End Get
        Set(ByVal strFile As String)
            m_strFile = strFile
        End Set
    End Property
    Public Property Material As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal strMat As String)
            m_strMaterial = strMat
        End Set
    End Property
    Public Property CodeConf As String
        Get
            Return m_strCodeConf
        End Get
        Set(ByVal strCodeConf As String)
            m_strCodeConf = strCodeConf
        End Set
    End Property
    Public Property Density As Double
        Get
            Return m_dDensity
        End Get
        Set(ByVal dDensity As Double)
            m_dDensity = dDensity
        End Set
    End Property
    Public Property DinFormat As Integer
        Get
            Return m_iDinFormat
        End Get
        Set(ByVal iDinFormat As Integer)
            m_iDinFormat = iDinFormat
        End Set
    End Property
    ''' <summary>
    ''' Returns the description, so a list control holding these objects shows that text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strDescr
    End Function

End Class

Public Class DimRatioBevel
    Private m_strDescr As String
    Private m_strFile As String
    Private m_dRatio As Double
    ''' <summary>
    ''' Trims both strings; the ratio is kept with no range check, so zero or negative values pass
    ''' through.
    ''' </summary>
    Public Sub New(ByVal strDescr As String, _
                   ByVal strFile As String, _
                   ByVal dRatio As Double)

        m_strDescr = strDescr.Trim
        m_strFile = strFile.Trim
        m_dRatio = dRatio

    End Sub
    Public Property Description As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal strDescr As String)
            m_strDescr = strDescr
        End Set
    End Property
    Public Property File As String
        Get
            Return m_strFile
        End Get
        Set(ByVal strFile As String)
            m_strFile = strFile
        End Set
    End Property
    Public Property Ratio As Double
        Get
            Return m_dRatio
        End Get
        Set(ByVal dRatio As Double)
            m_dRatio = dRatio
        End Set
    End Property
    ''' <summary>
    ''' Returns the constructor's trimmed description, or the value last assigned through
    ''' Description.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strDescr
    End Function

End Class
