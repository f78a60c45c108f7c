''' <summary>
''' Two plain data holders: ThreadNormative pairs a display name with a file name, a callout code
''' and an imperial flag, and ThreadInfo holds one thread item's diameter, two pitch values, length
''' and taper angle. Each constructor fills every field, and the properties read and write those
''' fields directly with no checks. Both override ToString to return their name, so converting
''' either object to a string gives that name.
''' </summary>
Public Class ThreadNormative
    Private m_strName As String
    Private m_strFile As String
    Private m_strCallCode As String
    Private m_bIsImperial As Boolean

    ''' <summary>
    ''' Arguments are stored as given, so null or empty strings are kept. The strCallName argument
    ''' becomes the value read back through CalloutCode.
    ''' </summary>
    Sub New(strName As String, strFile As String, strCallName As String, bImperial As Boolean)
        m_strName = strName
        m_strFile = strFile
        m_strCallCode = strCallName
        m_bIsImperial = bImperial
    End Sub

    ''' <summary>
    ''' This property and the next two are declared without As, so their type is Object. A setter's
    ''' value is converted to String when it is stored, and callers read an Object back.
    ''' </summary>
    Public Property Name
        Set(value)
            m_strName = value
        End Set
        Get
            Return m_strName
        End Get
    End Property
    Public Property FileName
        Set(value)
            m_strFile = value
        End Set
        Get
            Return m_strFile
        End Get
    End Property
    Public Property CalloutCode
        Set(value)
            m_strCallCode = value
        End Set
        Get
            Return m_strCallCode
        End Get
    End Property

    Public Property IsImperial As Boolean
        Get
            Return m_bIsImperial
        End Get
        Set(value As Boolean)
            m_bIsImperial = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the name field only; the file, callout code and imperial flag do not appear in the
    ''' string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strName
    End Function
End Class
Public Class ThreadInfo
    Private m_strItem As String
    Private m_dDiamVal As Double
    Private m_dPitch0 As Double
    Private m_dPitch1 As Double
    Private m_dLen As Double
    Private m_dTaperAngle As Double
    ''' <summary>
    ''' When dLen or dAngle is omitted it is stored as 0. For example, New("x", 10, 1.5, 1.25) gives
    ''' Length 0 and TaperAngle 0.
    ''' </summary>
    Sub New(strItemName As String, dDiam As Double, dPitch0 As Double, dPitch1 As Double, Optional dLen As Double = 0, Optional dAngle As Double = 0)
        m_strItem = strItemName
        m_dDiamVal = dDiam
        m_dPitch0 = dPitch0
        m_dPitch1 = dPitch1
        m_dLen = dLen
        m_dTaperAngle = dAngle
    End Sub

    Public Property ItemName As String
        Get
            Return m_strItem
        End Get
        Set(value As String)
            m_strItem = value
        End Set
    End Property
    Public Property Diameter As Double
        Get
            Return m_dDiamVal
        End Get
        Set(value As Double)
            m_dDiamVal = value
        End Set
    End Property
    Public Property TaperAngle As Double
        Get
            Return m_dTaperAngle
        End Get
        Set(value As Double)
            m_dTaperAngle = value
        End Set
    End Property
    Public Property Pitch0 As Double
        Get
            Return m_dPitch0
        End Get
        Set(value As Double)
            m_dPitch0 = value
        End Set
    End Property
    Public Property Pitch1 As Double
        Get
            Return m_dPitch1
        End Get
        Set(value As Double)
            m_dPitch1 = value
        End Set
    End Property
    Public Property Length As Double
        Get
            Return m_dLen
        End Get
        Set(value As Double)
            m_dLen = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the item name alone; none of the numeric values appear in the string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return m_strItem
    End Function
End Class
