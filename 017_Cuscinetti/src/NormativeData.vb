''' <summary>
''' Holds four text values (a name, a description and two file references), trims them once when the
''' object is built, exposes them through read/write properties and uses the name as the object's
''' text form.
''' </summary>
Public Class NormativeData
    Private m_strName As String
    Private m_strFile As String
    Private m_strDescr As String
    Private m_strMatFile As String
    ''' <summary>
    ''' Every argument is trimmed, so passing Nothing for any of them raises a
    ''' NullReferenceException before the object is created.
    ''' </summary>
    Public Sub New(ByVal strName As String, ByVal strFile As String, ByVal strDescr As String, ByVal strMathfile As String)
        m_strName = strName.Trim
        m_strFile = strFile.Trim
        m_strDescr = strDescr.Trim
        m_strMatFile = strMathfile.Trim
    End Sub
    ''' <summary>
    ''' This setter and those below store the value as given, without the trimming that the
    ''' constructor applies.
    ''' </summary>
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal Value As String)
            m_strDescr = Value
        End Set
    End Property
    Public Property FileDim() As String
        Get
            Return m_strFile
        End Get
        Set(ByVal Value As String)
            m_strFile = Value
        End Set
    End Property
    Public Property FileMat() As String
        Get
            Return m_strMatFile
        End Get
        Set(ByVal Value As String)
            m_strMatFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the name, so any conversion of the object to text shows the name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strName
    End Function
End Class
