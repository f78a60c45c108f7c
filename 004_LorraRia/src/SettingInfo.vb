''' <summary>
''' Holds a display name paired with an integer identifier, both changeable after construction;
''' converting an instance to text yields only the name, while the ID stays available through its
''' property.
''' </summary>
Public Class SettingInfo
    Private m_strName As String
    Private m_IId As Integer

    ''' <summary>
    ''' Stores both values as given, with no check for a Nothing name or a repeated ID.
    ''' </summary>
    Public Sub New(strName As String, iId As Integer)
        m_strName = strName
        m_IId = iId
    End Sub

    Public Property Name As String
        Get
            Return m_strName
        End Get
        Set(value As String)
            m_strName = value
        End Set
    End Property

    Public Property ID As Integer
        Get
            Return m_IId
        End Get
        Set(value As Integer)
            m_IId = value
        End Set
    End Property

    ''' <summary>
    ''' Two instances with the same name but different IDs produce identical text here.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strName
    End Function
End Class
