''' <summary>
''' A placement: a position and a rotation (axis and angle in degrees), kept as an ICMatrix4d.
''' The local axes are the rotated X, Y and Z axes.
''' </summary>
Public Class ICTransform

    Private m_cMatrix As New ICMatrix4d

    Public Sub SetPosition(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
        m_cMatrix.SetTranslation(dX, dY, dZ)
    End Sub

    Public Sub GetPosition(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
        m_cMatrix.GetTranslation(dX, dY, dZ)
    End Sub

    ''' <summary>Sets the rotation to dAngle degrees about the axis (dX, dY, dZ).</summary>
    Public Sub SetRotation(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, ByVal dAngle As Double)
        Dim v As New ICVector4d
        v.SetPosition(dX, dY, dZ)
        m_cMatrix.SetRotationAboutArbitraryAxis(v, dAngle)
    End Sub

    Public Sub GetRotation(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double, ByRef dAngle As Double)
        m_cMatrix.GetAxisAndAngle(dX, dY, dZ, dAngle)
    End Sub

    ''' <summary>Takes the position and rotation of another placement.</summary>
    Public Sub InheritTransform(ByVal cSource As ICTransform)
        m_cMatrix.Copy(cSource.Matrix)
    End Sub

    ''' <summary>Moves the position along the local axes.</summary>
    Public Sub ShiftLocal(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double)
        Dim v As New ICVector4d
        v.SetPosition(dX, dY, dZ)
        Dim w As ICVector4d = m_cMatrix.MultiplyByVector(v)
        m_cMatrix.SetTranslation(w.X, w.Y, w.Z, True)
    End Sub

    ''' <summary>The local X (1), Y (2) or Z (3) axis in the parent's coordinates.</summary>
    Public Function AxisVector(ByVal iAxis As Integer) As ICVector4d
        Dim v As New ICVector4d
        Dim i As Integer = Math.Min(Math.Max(iAxis, 1), 3) - 1
        v.SetPosition(m_cMatrix.Value(i, 0), m_cMatrix.Value(i, 1), m_cMatrix.Value(i, 2))
        Return v
    End Function

    ''' <summary>Turns the placement dAngle degrees about its own X (1), Y (2) or Z (3) axis.</summary>
    Public Sub RotateAboutLocalAxis(ByVal iAxis As Integer, ByVal dAngle As Double)
        Dim vAxis As New ICVector4d
        Select Case iAxis
            Case 1 : vAxis.SetPosition(1, 0, 0)
            Case 2 : vAxis.SetPosition(0, 1, 0)
            Case Else : vAxis.SetPosition(0, 0, 1)
        End Select
        ' local turn first, then the present rotation: R' = Rlocal * R
        Dim mLocal As New ICMatrix4d
        mLocal.SetRotationAboutArbitraryAxis(vAxis, dAngle)
        Dim dX, dY, dZ As Double
        m_cMatrix.GetTranslation(dX, dY, dZ)
        m_cMatrix.SetTranslation(0, 0, 0)
        mLocal.MultiplySelfByMatrix(m_cMatrix)
        mLocal.SetTranslation(dX, dY, dZ)
        m_cMatrix = mLocal
    End Sub

    ''' <summary>The placement as a matrix.</summary>
    Friend ReadOnly Property Matrix() As ICMatrix4d
        Get
            Return m_cMatrix
        End Get
    End Property

End Class
