Imports interop.ICApiIronCAD

''' <summary>
''' The extent of an element along its own axes, in the page units of its document: DistX is
''' the length, DistY the width and DistZ the height (the SB_L, SB_W and SB_H tags).
''' </summary>
Public Class IPROElementBoundingBox

    Private m_cIZElement As IZElement
    Private m_dDistX As Double
    Private m_dDistY As Double
    Private m_dDistZ As Double

    Public Sub New(ByVal cIZElement As IZElement)
        m_cIZElement = cIZElement
    End Sub

    ''' <summary>
    ''' Reads the box of the element's body (min X, Y, Z, max X, Y, Z in the system length unit, in
    ''' the part's coordinates).
    ''' False when the element has no body or the box cannot be read.
    ''' </summary>
    Public Function CalculateBoundingBox() As Boolean
        Try
            Dim cIZPart As IZPart = TryCast(m_cIZElement, IZPart)
            If cIZPart Is Nothing Then Return False
            Dim cIZBody As IZBody = cIZPart.GetBody(False)
            If cIZBody Is Nothing Then Return False
            Dim aBox() As Double = cIZBody.GetBoundingBox()
            If aBox Is Nothing OrElse aBox.Length < 6 Then Return False

            Dim cIPROUnits As New IPROUnits(m_cIZElement)
            m_dDistX = cIPROUnits.ConvertUnits(Nothing, aBox(3) - aBox(0), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            m_dDistY = cIPROUnits.ConvertUnits(Nothing, aBox(4) - aBox(1), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            m_dDistZ = cIPROUnits.ConvertUnits(Nothing, aBox(5) - aBox(2), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public ReadOnly Property DistX() As Double
        Get
            Return m_dDistX
        End Get
    End Property

    Public ReadOnly Property DistY() As Double
        Get
            Return m_dDistY
        End Get
    End Property

    Public ReadOnly Property DistZ() As Double
        Get
            Return m_dDistZ
        End Get
    End Property

End Class
