''' <summary>
''' Holds one normative entry: a name, a description and two file references, named FileDim and
''' FileMat by their properties. The constructor trims all four values, but the property setters
''' store values unchanged. ToString returns only the name.
''' </summary>
Public Class NormativeData
    Private m_strName As String
    Private m_strFile As String
    Private m_strDescr As String
    Private m_strMatFile As String

    ''' <summary>
    ''' Trim is called on every argument, so none of the four may be Nothing.
    ''' </summary>
    Public Sub New(ByVal strName As String, ByVal strFile As String, ByVal strDescr As String, ByVal strMathfile As String)
        m_strName = strName.Trim()
        m_strFile = strFile.Trim()
        m_strDescr = strDescr.Trim()
        m_strMatFile = strMathfile.Trim()
    End Sub

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal strVal As String)
            m_strName = strVal
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal strVal As String)
            m_strDescr = strVal
        End Set
    End Property

    Public Property FileDim() As String
        Get
            Return m_strFile
        End Get
        Set(ByVal strVal As String)
            m_strFile = strVal
        End Set
    End Property

    Public Property FileMat() As String
        Get
            Return m_strMatFile
        End Get
        Set(ByVal strVal As String)
            m_strMatFile = strVal
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return m_strName
    End Function
End Class
