''' <summary>
''' A 4x4 transform in IronCAD's layout: points are row vectors (p' = p * M), the rotation sits in
''' rows 0 to 2 and the translation in row 3, Value(3, 0 to 2). A * B applies A first, then B.
''' Angles are in degrees; a rotation is right-handed about its axis.
''' </summary>
Public Class ICMatrix4d

    Private m_d(3, 3) As Double

    Public Sub New()
        SetIdentity()
    End Sub

    Private Sub SetIdentity()
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                m_d(i, j) = If(i = j, 1.0, 0.0)
            Next
        Next
    End Sub

    Public Property Value(ByVal iRow As Integer, ByVal iCol As Integer) As Double
        Get
            Return m_d(iRow, iCol)
        End Get
        Set(ByVal dValue As Double)
            m_d(iRow, iCol) = dValue
        End Set
    End Property

    ''' <summary>Takes the values of a Double(3, 3) array, or of 16 values row by row.</summary>
    Public Sub SetMatrix(ByVal vMatrix As Object)
        Dim a As Array = CType(vMatrix, Array)
        If a.Rank = 2 Then
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    m_d(i, j) = CDbl(a.GetValue(a.GetLowerBound(0) + i, a.GetLowerBound(1) + j))
                Next
            Next
        Else
            Dim iBase As Integer = a.GetLowerBound(0)
            For k As Integer = 0 To 15
                m_d(k \ 4, k Mod 4) = CDbl(a.GetValue(iBase + k))
            Next
        End If
    End Sub

    ''' <summary>Takes the values of another matrix.</summary>
    Public Sub Copy(ByVal mSource As ICMatrix4d)
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                m_d(i, j) = mSource.Value(i, j)
            Next
        Next
    End Sub

    Public Function IsMatrixEqual(ByVal m As ICMatrix4d) As Boolean
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                If Math.Abs(m_d(i, j) - m.Value(i, j)) > 0.000001 Then Return False
            Next
        Next
        Return True
    End Function

    ''' <summary>The determinant of the rotation part (negative for a mirroring transform).</summary>
    Public ReadOnly Property Determinant() As Double
        Get
            Return m_d(0, 0) * (m_d(1, 1) * m_d(2, 2) - m_d(1, 2) * m_d(2, 1)) _
                 - m_d(0, 1) * (m_d(1, 0) * m_d(2, 2) - m_d(1, 2) * m_d(2, 0)) _
                 + m_d(0, 2) * (m_d(1, 0) * m_d(2, 1) - m_d(1, 1) * m_d(2, 0))
        End Get
    End Property

    ''' <summary>Replaces the matrix by its inverse (unchanged if it has none).</summary>
    Public Sub Invert()
        Dim a(3, 7) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                a(i, j) = m_d(i, j)
                a(i, j + 4) = If(i = j, 1.0, 0.0)
            Next
        Next
        For c As Integer = 0 To 3
            Dim p As Integer = c
            For r As Integer = c + 1 To 3
                If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
            Next
            If Math.Abs(a(p, c)) < 1.0E-300 Then Exit Sub
            If p <> c Then
                For j As Integer = 0 To 7
                    Dim t As Double = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                Next
            End If
            Dim d As Double = a(c, c)
            For j As Integer = 0 To 7
                a(c, j) /= d
            Next
            For r As Integer = 0 To 3
                If r <> c AndAlso a(r, c) <> 0 Then
                    Dim f As Double = a(r, c)
                    For j As Integer = 0 To 7
                        a(r, j) -= f * a(c, j)
                    Next
                End If
            Next
        Next
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                m_d(i, j) = a(i, j + 4)
            Next
        Next
    End Sub

    ''' <summary>Me = Me * m: this transform first, then m.</summary>
    Public Sub MultiplySelfByMatrix(ByVal m As ICMatrix4d)
        Dim r(3, 3) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                Dim s As Double = 0
                For k As Integer = 0 To 3
                    s += m_d(i, k) * m.Value(k, j)
                Next
                r(i, j) = s
            Next
        Next
        m_d = r
    End Sub

    ''' <summary>Appends a transform after this one (as MultiplySelfByMatrix).</summary>
    Public Sub AppendTransform(ByVal m As ICMatrix4d)
        MultiplySelfByMatrix(m)
    End Sub

    ''' <summary>The point transformed by the matrix (rotation and translation).</summary>
    Public Function MultiplyByPoint(ByVal v As ICVector4d) As ICVector4d
        Dim r As New ICVector4d
        r.SetPosition(v.X * m_d(0, 0) + v.Y * m_d(1, 0) + v.Z * m_d(2, 0) + m_d(3, 0),
                      v.X * m_d(0, 1) + v.Y * m_d(1, 1) + v.Z * m_d(2, 1) + m_d(3, 1),
                      v.X * m_d(0, 2) + v.Y * m_d(1, 2) + v.Z * m_d(2, 2) + m_d(3, 2))
        Return r
    End Function

    ''' <summary>The direction transformed by the matrix (rotation only).</summary>
    Public Function MultiplyByVector(ByVal v As ICVector4d) As ICVector4d
        Dim r As New ICVector4d
        r.SetPosition(v.X * m_d(0, 0) + v.Y * m_d(1, 0) + v.Z * m_d(2, 0),
                      v.X * m_d(0, 1) + v.Y * m_d(1, 1) + v.Z * m_d(2, 1),
                      v.X * m_d(0, 2) + v.Y * m_d(1, 2) + v.Z * m_d(2, 2))
        r.Epsilon = v.Epsilon
        Return r
    End Function

    Public Sub GetTranslation(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double)
        dX = m_d(3, 0)
        dY = m_d(3, 1)
        dZ = m_d(3, 2)
    End Sub

    ''' <summary>Sets the translation, or adds to it when bCombine is True.</summary>
    Public Sub SetTranslation(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, Optional ByVal bCombine As Boolean = False)
        If bCombine Then
            m_d(3, 0) += dX
            m_d(3, 1) += dY
            m_d(3, 2) += dZ
        Else
            m_d(3, 0) = dX
            m_d(3, 1) = dY
            m_d(3, 2) = dZ
        End If
    End Sub

    ''' <summary>
    ''' Sets the rotation part to a turn of dAngle degrees about an axis through the origin, or,
    ''' when bCombine is True, turns the present rotation further by it. The translation stays.
    ''' </summary>
    Public Sub SetRotationAboutArbitraryAxis(ByVal vAxis As ICVector4d, ByVal dAngle As Double, Optional ByVal bCombine As Boolean = False)
        Dim r(2, 2) As Double
        RotationRows(vAxis.X, vAxis.Y, vAxis.Z, dAngle, r)
        If bCombine Then
            Dim n(2, 2) As Double
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    n(i, j) = m_d(i, 0) * r(0, j) + m_d(i, 1) * r(1, j) + m_d(i, 2) * r(2, j)
                Next
            Next
            r = n
        End If
        For i As Integer = 0 To 2
            For j As Integer = 0 To 2
                m_d(i, j) = r(i, j)
            Next
        Next
    End Sub

    ''' <summary>As SetRotationAboutArbitraryAxis about the X (1), Y (2) or Z (3) axis.</summary>
    Public Sub SetRotation(ByVal iAxis As Integer, ByVal dAngle As Double, Optional ByVal bCombine As Boolean = False)
        Dim v As New ICVector4d
        Select Case iAxis
            Case 1 : v.SetPosition(1, 0, 0)
            Case 2 : v.SetPosition(0, 1, 0)
            Case Else : v.SetPosition(0, 0, 1)
        End Select
        SetRotationAboutArbitraryAxis(v, dAngle, bCombine)
    End Sub

    ''' <summary>
    ''' The transform that takes point vFromPt to vToPt and turns direction vFromVec onto vToVec
    ''' (by the smallest turn).
    ''' </summary>
    Public Sub SetRotationFromPtAndVecToPtAndVec(ByVal vFromPt As ICVector4d, ByVal vFromVec As ICVector4d, ByVal vToPt As ICVector4d, ByVal vToVec As ICVector4d)
        Dim a As New ICVector4d : a.Copy(vFromVec) : a.Normalize()
        Dim b As New ICVector4d : b.Copy(vToVec) : b.Normalize()
        Dim vAxis As New ICVector4d
        vAxis.SetPosition(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        Dim dAngle As Double = a.AngleBetween(b)
        If vAxis.Length < 0.000000001 Then
            If a.Dot(b) >= 0 Then
                dAngle = 0
                vAxis.SetPosition(0, 0, 1)
            Else
                ' opposite directions: half a turn about any axis normal to a
                If Math.Abs(a.X) < 0.9 Then vAxis.SetPosition(0, a.Z, -a.Y) Else vAxis.SetPosition(-a.Z, 0, a.X)
                dAngle = 180
            End If
        End If
        SetIdentity()
        SetRotationAboutArbitraryAxis(vAxis, dAngle)
        Dim p As ICVector4d = MultiplyByVector(vFromPt)
        SetTranslation(vToPt.X - p.X, vToPt.Y - p.Y, vToPt.Z - p.Z)
    End Sub

    ''' <summary>The rotation as a unit axis and an angle of 0 to 180 degrees.</summary>
    Public Sub GetAxisAndAngle(ByRef dX As Double, ByRef dY As Double, ByRef dZ As Double, ByRef dAngle As Double)
        ' column-vector form of the rotation: c(i, j) = m(j, i)
        Dim dTrace As Double = m_d(0, 0) + m_d(1, 1) + m_d(2, 2)
        Dim dCos As Double = (dTrace - 1) / 2
        If dCos > 1 Then dCos = 1
        If dCos < -1 Then dCos = -1
        Dim dRad As Double = Math.Acos(dCos)
        Dim ax As Double = m_d(1, 2) - m_d(2, 1)
        Dim ay As Double = m_d(2, 0) - m_d(0, 2)
        Dim az As Double = m_d(0, 1) - m_d(1, 0)
        Dim dLen As Double = Math.Sqrt(ax * ax + ay * ay + az * az)
        If dRad < 0.000000001 Then
            dX = 0 : dY = 0 : dZ = 1 : dAngle = 0
            Exit Sub
        End If
        If dLen < 0.000001 Then
            ' half a turn: the axis from the diagonal
            ax = Math.Sqrt(Math.Max(0, (m_d(0, 0) + 1) / 2))
            ay = Math.Sqrt(Math.Max(0, (m_d(1, 1) + 1) / 2))
            az = Math.Sqrt(Math.Max(0, (m_d(2, 2) + 1) / 2))
            If ax >= ay AndAlso ax >= az Then
                If m_d(0, 1) < 0 Then ay = -ay
                If m_d(0, 2) < 0 Then az = -az
            ElseIf ay >= az Then
                If m_d(0, 1) < 0 Then ax = -ax
                If m_d(1, 2) < 0 Then az = -az
            Else
                If m_d(0, 2) < 0 Then ax = -ax
                If m_d(1, 2) < 0 Then ay = -ay
            End If
            dLen = Math.Sqrt(ax * ax + ay * ay + az * az)
        End If
        dX = ax / dLen : dY = ay / dLen : dZ = az / dLen
        dAngle = dRad * 180.0 / Math.PI
    End Sub

    ''' <summary>As GetAxisAndAngle, with the axis in a vector.</summary>
    Public Sub GetVectorAxisAndAngle(ByRef vAxis As ICVector4d, ByRef dAngle As Double)
        Dim dX, dY, dZ As Double
        GetAxisAndAngle(dX, dY, dZ, dAngle)
        If vAxis Is Nothing Then vAxis = New ICVector4d
        vAxis.SetPosition(dX, dY, dZ)
    End Sub

    ''' <summary>The rotation rows (row-vector form) of a turn about an axis.</summary>
    Friend Shared Sub RotationRows(ByVal dX As Double, ByVal dY As Double, ByVal dZ As Double, ByVal dAngle As Double, ByRef r(,) As Double)
        Dim dLen As Double = Math.Sqrt(dX * dX + dY * dY + dZ * dZ)
        If dLen = 0 Then
            dX = 0 : dY = 0 : dZ = 1
        Else
            dX /= dLen : dY /= dLen : dZ /= dLen
        End If
        Dim t As Double = dAngle * Math.PI / 180.0
        Dim c As Double = Math.Cos(t), s As Double = Math.Sin(t), k As Double = 1 - c
        ' column form c(i, j) transposed into rows
        r(0, 0) = c + dX * dX * k : r(1, 0) = dX * dY * k - dZ * s : r(2, 0) = dX * dZ * k + dY * s
        r(0, 1) = dY * dX * k + dZ * s : r(1, 1) = c + dY * dY * k : r(2, 1) = dY * dZ * k - dX * s
        r(0, 2) = dZ * dX * k - dY * s : r(1, 2) = dZ * dY * k + dX * s : r(2, 2) = c + dZ * dZ * k
    End Sub

End Class
