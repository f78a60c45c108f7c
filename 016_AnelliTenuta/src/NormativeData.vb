''' <summary>
''' Holds one normative entry: a name, a description and two file names, exposed as FileDim and
''' FileMat, each trimmed of surrounding whitespace when constructed.
''' </summary>
Public Class NormativeData
    Private m_strName As String
    Private m_strFile As String
    Private m_strDescr As String
    Private m_strMatFile As String
    ''' <summary>
    ''' Every argument must be non-Nothing because Trim is called on each.
    ''' </summary>
    Public Sub New(strName As String, strFile As String, strDescr As String, strMathfile As String)
        m_strName = strName.Trim
        m_strFile = strFile.Trim
        m_strDescr = strDescr.Trim
        m_strMatFile = strMathfile.Trim
    End Sub

    Property Name As String
        Get
            Return Me.m_strName
        End Get
        Set(value As String)
            ' Unlike the constructor, the setters store values without trimming.
            Me.m_strName = value
        End Set
    End Property

    Property Description As String
        Get
            Return Me.m_strDescr
        End Get
        Set(value As String)
            Me.m_strDescr = value
        End Set
    End Property

    Property FileDim As String
        Get
            Return Me.m_strFile
        End Get
        Set(value As String)
            Me.m_strFile = value
        End Set
    End Property

    Property FileMat As String
        Get
            Return Me.m_strMatFile
        End Get
        Set(value As String)
            Me.m_strMatFile = value
        End Set
    End Property

    Public Overrides Function toString() As String
        ' Converting the object to text yields only its name.
        Return Me.m_strName
    End Function
End Class
