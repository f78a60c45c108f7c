Public Class NormativeDataPulley
    Private m_strDescr As String
    Private m_strFile As String
    Private m_strCodeConf As String
    Private m_strPas As String
    Private m_dblLCinghia As Double

    ''' <summary>
    ''' Each string argument is trimmed of leading and trailing white space before storage, so a
    ''' Nothing string raises NullReferenceException here; the Double is stored exactly as given,
    ''' with no range check.
    ''' </summary>
    Public Sub New(ByVal strDescr As String, ByVal strFile As String, _
         ByVal strCodeConf As String, ByVal strPas As String, ByVal dLCinghia As Double)
        MyBase.New()
        m_strDescr = strDescr.Trim()
        m_strFile = strFile.Trim()
        m_strCodeConf = strCodeConf.Trim()
        m_strPas = strPas.Trim()
        m_dblLCinghia = dLCinghia
    End Sub

    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal Value As String)
            ' Unlike the constructor, the setters store values without trimming, so surrounding
            ' spaces set later are kept and returned.
            m_strDescr = Value
        End Set
    End Property

    Public Property File() As String
        Get
            Return m_strFile
        End Get
        Set(ByVal Value As String)
            m_strFile = Value
        End Set
    End Property

    Public Property PAS() As String
        Get
            Return m_strPas
        End Get
        Set(ByVal Value As String)
            m_strPas = Value
        End Set
    End Property

    Public Property CodeConf() As String
        Get
            Return m_strCodeConf
        End Get
        Set(ByVal Value As String)
            m_strCodeConf = Value
        End Set
    End Property

    Public Property LCinghia() As Double
        Get
            Return m_dblLCinghia
        End Get
        Set(ByVal Value As Double)
            m_dblLCinghia = Value
        End Set
    End Property

    ''' <summary>
    ''' Overrides Object.ToString, so anything that turns the object into text, such as string
    ''' formatting, shows the description alone and returns Nothing if the description was set to
    ''' Nothing.
    ''' </summary>
    Public Overrides Function toString() As String
        Return (m_strDescr)
    End Function
End Class
