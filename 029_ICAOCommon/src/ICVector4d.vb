''' <summary>
''' A point or direction in space (homogeneous w = 1 for points). Angles are in degrees.
''' </summary>
Public Class ICVector4d

    ''' <summary>How two directions lie to each other. Each spelling of one state has its value.</summary>
    Public Enum ICColinearStatus
        cvcNotColinear = 0

        ' same direction
        COLINEAR_SAMEDIRECTIONS = 1
        ColinearSameDirection = 1
        ICVectorParaSame = 1
        COLINEAR_PARALLEL = 1
        cvcIsColinear = 1

        ' opposite directions
        COLINEAR_OPPSITEDIRECTIONS = 2
        COLINEAR_ANTIPARALLEL = 2
        IC_COLINEAR_OPPOSITE_DIRECTION = 2
        cvcIsParallel = 2
    End Enum

    Private m_dX As Double
    Private m_dY As Double
    Private m_dZ As Double
    Private m_dEpsilon As Double = 0.000001

    Public Property X() As Double
        Get
            Return m_dX
        End Get
        Set(ByVal value As Double)
            m_dX = value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Return m_dY
        End Get
        Set(ByVal value As Double)
            m_dY = value
        End Set
    End Property

    Public Property Z() As Double
        Get
            Return m_dZ
        End Get
        Set(ByVal value As Double)
            m_dZ = value
        End Set
    End Property

    ''' <summary>Tolerance of GetColinearStatus (on the sine of the angle).</summary>
    Public Property Epsilon() As Double
        Get
            Return m_dEpsilon
        End Get
        Set(ByVal value As Double)
            m_dEpsilon = value
        End Set
    End Property

    Public ReadOnly Property Length() As Double
        Get
            Return Math.Sqrt(m_dX * m_dX + m_dY * m_dY + m_dZ * m_dZ)
        End Get
    End Property

    Public Sub SetPosition(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
        m_dX = dX
        m_dY = dY
        m_dZ = dZ
    End Sub

    Public Sub GetPosition(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
        dX = m_dX
        dY = m_dY
        dZ = m_dZ
    End Sub

    ''' <summary>The direction from point 1 to point 2, given coordinate by coordinate.</summary>
    Public Sub SetPositionFromPoints(ByVal dX1 As Double, ByVal dX2 As Double, ByVal dY1 As Double, ByVal dY2 As Double, ByVal dZ1 As Double, ByVal dZ2 As Double)
        m_dX = dX2 - dX1
        m_dY = dY2 - dY1
        m_dZ = dZ2 - dZ1
    End Sub

    ''' <summary>Takes the coordinates of another vector.</summary>
    Public Sub Copy(ByVal vSource As ICVector4d)
        m_dX = vSource.X
        m_dY = vSource.Y
        m_dZ = vSource.Z
        m_dEpsilon = vSource.Epsilon
    End Sub

    ''' <summary>Makes the vector one long; a zero vector stays zero.</summary>
    Public Sub Normalize()
        Dim dLen As Double = Length
        If dLen = 0 Then Exit Sub
        m_dX /= dLen
        m_dY /= dLen
        m_dZ /= dLen
    End Sub

    Public Function Dot(ByVal v As ICVector4d) As Double
        Return m_dX * v.X + m_dY * v.Y + m_dZ * v.Z
    End Function

    ''' <summary>The angle to another vector, 0 to 180 degrees (0 if one of them is zero).</summary>
    Public Function AngleBetween(ByVal v As ICVector4d) As Double
        Dim dLen As Double = Length * v.Length
        If dLen = 0 Then Return 0
        Dim dCos As Double = Dot(v) / dLen
        If dCos > 1 Then dCos = 1
        If dCos < -1 Then dCos = -1
        Return Math.Acos(dCos) * 180.0 / Math.PI
    End Function

    Public Function GetColinearStatus(ByVal v As ICVector4d) As ICColinearStatus
        Dim dLen As Double = Length * v.Length
        If dLen = 0 Then Return ICColinearStatus.cvcNotColinear
        Dim cx As Double = m_dY * v.Z - m_dZ * v.Y
        Dim cy As Double = m_dZ * v.X - m_dX * v.Z
        Dim cz As Double = m_dX * v.Y - m_dY * v.X
        Dim dSin As Double = Math.Sqrt(cx * cx + cy * cy + cz * cz) / dLen
        If dSin > m_dEpsilon Then Return ICColinearStatus.cvcNotColinear
        If Dot(v) > 0 Then Return ICColinearStatus.COLINEAR_SAMEDIRECTIONS
        Return ICColinearStatus.COLINEAR_OPPSITEDIRECTIONS
    End Function

    ''' <summary>Moves the point dDistance along the direction of vDirection.</summary>
    Public Sub MoveAlongVector(ByVal vDirection As ICVector4d, ByVal dDistance As Double)
        Dim dLen As Double = vDirection.Length
        If dLen = 0 Then Exit Sub
        m_dX += vDirection.X / dLen * dDistance
        m_dY += vDirection.Y / dLen * dDistance
        m_dZ += vDirection.Z / dLen * dDistance
    End Sub

    ''' <summary>Rotates about the X (1), Y (2) or Z (3) axis through the origin.</summary>
    Public Sub Rotate(ByVal iAxis As ICRotateAbout, ByVal dAngle As Double)
        Dim vAxis As New ICVector4d
        Select Case CInt(iAxis)
            Case 1 : vAxis.SetPosition(1, 0, 0)
            Case 2 : vAxis.SetPosition(0, 1, 0)
            Case Else : vAxis.SetPosition(0, 0, 1)
        End Select
        RotateAboutArbitraryAxis(vAxis, dAngle)
    End Sub

    ''' <summary>Rotates about an axis through the origin, right-handed.</summary>
    Public Sub RotateAboutArbitraryAxis(ByVal vAxis As ICVector4d, ByVal dAngle As Double)
        Dim m As New ICMatrix4d
        m.SetRotationAboutArbitraryAxis(vAxis, dAngle)
        Dim v As ICVector4d = m.MultiplyByVector(Me)
        SetPosition(v.X, v.Y, v.Z)
    End Sub

End Class

''' <summary>The axes ICVector4d.Rotate turns about.</summary>
Public Enum ICRotateAbout
    icRotAboutY = 2
End Enum
