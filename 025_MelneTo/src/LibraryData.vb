''' <summary>
''' Holds one library entry as five strings: a name, a parameters file, a code schema, a description
''' schema and a material file. The constructor trims every value it receives, but the property
''' setters store values unchanged, so only constructor input is guaranteed to be free of outer
''' whitespace.
''' </summary>
Public Class LibraryData

#Region "Attributes"

    Private m_strName As String
    Private m_strFile As String
    Private m_strCodeSchema As String
    Private m_strDescrSchema As String
    Private m_strFileMaterial As String

#End Region

#Region "Constructor"

    Public Sub New(ByVal strName As String, _
                   ByVal strFile As String, _
                   ByVal strCodeSchema As String, _
                   ByVal strDescrSchema As String, _
                   ByVal strFileMaterial As String)
        ' Trim is called on each argument, so passing Nothing for any of the five strings throws a
        ' NullReferenceException before the object is built.
        m_strName = strName.Trim()
        m_strFile = strFile.Trim()
        m_strCodeSchema = strCodeSchema.Trim()
        m_strDescrSchema = strDescrSchema.Trim()
        m_strFileMaterial = strFileMaterial.Trim()
    End Sub

#End Region

#Region "Properties"

    Public Property Name() As String
        Get
            Return Me.m_strName
        End Get
        Set(ByVal value As String)
            ' Unlike the constructor, setters do not trim, so " A " set here stays " A ".
            Me.m_strName = value
        End Set
    End Property

    Public Property FileParameters() As String
        Get
            ' This returns the value the constructor received as strFile.
            Return Me.m_strFile
        End Get
        Set(ByVal value As String)
            Me.m_strFile = value
        End Set
    End Property

    Public Property CodeSchema() As String
        Get
            Return Me.m_strCodeSchema
        End Get
        Set(ByVal value As String)
            Me.m_strCodeSchema = value
        End Set
    End Property

    Public Property DescrSchema() As String
        Get
            Return Me.m_strDescrSchema
        End Get
        Set(ByVal value As String)
            Me.m_strDescrSchema = value
        End Set
    End Property

    Public Property FileMaterial() As String
        Get
            Return Me.m_strFileMaterial
        End Get
        Set(ByVal value As String)
            Me.m_strFileMaterial = value
        End Set
    End Property

#End Region

#Region "Method"

    ''' <summary>
    ''' Returns only the name, so anything that shows this object through ToString shows just its
    ''' name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strName
    End Function

#End Region

End Class
