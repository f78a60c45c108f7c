' Holds one sprocket data record: a description, file name, material, configuration code, density,
' several dimensional values and a plate count. The constructor normalises the input once, and the
' properties then read and write the backing fields directly with no checks. ToString returns the
' description, so the record displays by that text wherever it is shown as a string.
Imports System

Public Class NormativeDataSprocket
    ' INTERNAL VARIABLES
    Private m_strDescr As String
    Private m_strFile As String
    Private m_strMaterial As String
    Private m_strCodeConf As String
    Private m_dDensity As Double
    Private m_dLPlate As Double
    Private m_dLTot As Double
    Private m_dPitch As Double
    Private m_dLInt As Double
    Private m_dDc As Double
    ''' <summary>
    ''' The plate count is stored as an Integer, even though the constructor receives it as a
    ''' Double.
    ''' </summary>
    Private m_iPlateNum As Integer

    ''' <summary>
    ''' The four string arguments are trimmed here, so each must be non-Nothing, or Trim throws
    ''' NullReferenceException. The numeric arguments are stored unchanged and are not validated.
    ''' </summary>
    Public Sub New(ByVal strDescr As String, ByVal strFile As String, ByVal strMat As String, ByVal strCodeConf As String, ByVal dDensity As Double, ByVal LPlate As Double, ByVal LTot As Double, ByVal Pitch As Double, ByVal Lint As Double, ByVal dc As Double, ByVal PlateNum As Double)
        m_strDescr = strDescr.Trim()
        m_strFile = strFile.Trim()
        m_strMaterial = strMat.Trim()
        m_strCodeConf = strCodeConf.Trim()
        m_dDensity = dDensity
        m_dLPlate = LPlate
        m_dLTot = LTot
        m_dPitch = Pitch
        m_dLInt = Lint
        m_dDc = dc
        ' CInt rounds to the nearest integer, sending ties to the even one: 3.5 becomes 4 and 2.5
        ' becomes 2. A value outside the Integer range throws OverflowException.
        m_iPlateNum = CInt(PlateNum)
    End Sub

    ''' <summary>
    ''' The string setters store the value exactly as given. Text assigned after construction is not
    ''' trimmed the way the constructor's arguments are.
    ''' </summary>
    Public Property Description() As String
        Get
            Return m_strDescr
        End Get
        Set(ByVal value As String)
            m_strDescr = value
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

    Public Property Material() As String
        Get
            Return m_strMaterial
        End Get
        Set(ByVal Value As String)
            m_strMaterial = Value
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

    Public Property Density() As Double
        Get
            Return m_dDensity
        End Get
        Set(ByVal value As Double)
            m_dDensity = value
        End Set
    End Property

    Public Property LPlate() As Double
        Get
            Return m_dLPlate
        End Get
        Set(ByVal Value As Double)
            m_dLPlate = Value
        End Set
    End Property

    Public Property LTot() As Double
        Get
            Return m_dLTot
        End Get
        Set(ByVal Value As Double)
            m_dLTot = Value
        End Set
    End Property

    Public Property Pitch() As Double
        Get
            Return m_dPitch
        End Get
        Set(ByVal Value As Double)
            m_dPitch = Value
        End Set
    End Property

    Public Property LInt() As Double
        Get
            Return m_dLInt
        End Get
        Set(ByVal Value As Double)
            m_dLInt = Value
        End Set
    End Property

    Public Property DC() As Double
        Get
            Return m_dDc
        End Get
        Set(ByVal Value As Double)
            m_dDc = Value
        End Set
    End Property

    Public Property PlateNum() As Integer
        Get
            Return m_iPlateNum
        End Get
        Set(ByVal Value As Integer)
            m_iPlateNum = Value
        End Set
    End Property

    ''' <summary>
    ''' Returning the description makes any code that shows this object through ToString display the
    ''' description.
    ''' </summary>
    Public Overloads Overrides Function ToString() As String
        Return m_strDescr
    End Function
End Class
