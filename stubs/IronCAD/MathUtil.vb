' Stand-in for IronCAD's math kernel (part of the IronCAD stand-in, see Program.vb): 4x4 matrices
' as 16 doubles, row by row, for row vectors (p' = p * M, translation in elements 12..14), as the
' add-ins read ZMathMatrix.Data and the arrays GetFastenerParent fills. Angles are in degrees, as
' the position component holds them.
Public Module MathUtil

    Public Function Identity() As Double()
        Return New Double() {1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1}
    End Function

    Public Function Multiply(a() As Double, b() As Double) As Double()
        Dim r(15) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                Dim s As Double = 0
                For k As Integer = 0 To 3
                    s += a(i * 4 + k) * b(k * 4 + j)
                Next
                r(i * 4 + j) = s
            Next
        Next
        Return r
    End Function

    ''' <summary>Inverse by Gauss-Jordan elimination; a singular matrix gives the identity.</summary>
    Public Function Invert(m() As Double) As Double()
        Dim a(3, 7) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                a(i, j) = m(i * 4 + j)
            Next
            a(i, 4 + i) = 1
        Next
        For c As Integer = 0 To 3
            Dim p As Integer = c
            For r As Integer = c + 1 To 3
                If Math.Abs(a(r, c)) > Math.Abs(a(p, c)) Then p = r
            Next
            If Math.Abs(a(p, c)) < 1.0E-300 Then Return Identity()
            For j As Integer = 0 To 7
                Dim t As Double = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
            Next
            Dim d As Double = a(c, c)
            For j As Integer = 0 To 7
                a(c, j) /= d
            Next
            For r As Integer = 0 To 3
                If r <> c Then
                    Dim f As Double = a(r, c)
                    For j As Integer = 0 To 7
                        a(r, j) -= f * a(c, j)
                    Next
                End If
            Next
        Next
        Dim res(15) As Double
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                res(i * 4 + j) = a(i, 4 + j)
            Next
        Next
        Return res
    End Function

    ''' <summary>Rotation about the axis (ax, ay, az) by angle degrees, then the translation.</summary>
    Public Function FromAxisAngle(ax As Double, ay As Double, az As Double, angleDeg As Double, tx As Double, ty As Double, tz As Double) As Double()
        Dim m() As Double = Identity()
        Dim l As Double = Math.Sqrt(ax * ax + ay * ay + az * az)
        If l > 1.0E-12 AndAlso angleDeg <> 0 Then
            ax /= l : ay /= l : az /= l
            Dim t As Double = angleDeg * Math.PI / 180
            Dim c As Double = Math.Cos(t), s As Double = Math.Sin(t), v As Double = 1 - c
            ' Row-vector form: the transpose of the usual column-vector rotation.
            m(0) = c + ax * ax * v : m(1) = ay * ax * v + az * s : m(2) = az * ax * v - ay * s
            m(4) = ax * ay * v - az * s : m(5) = c + ay * ay * v : m(6) = az * ay * v + ax * s
            m(8) = ax * az * v + ay * s : m(9) = ay * az * v - ax * s : m(10) = c + az * az * v
        End If
        m(12) = tx : m(13) = ty : m(14) = tz
        Return m
    End Function

    ''' <summary>Axis (unit) and angle in degrees of the rotation part; no rotation gives (0,0,1), 0.</summary>
    Public Sub ToAxisAngle(m() As Double, ByRef ax As Double, ByRef ay As Double, ByRef az As Double, ByRef angleDeg As Double)
        Dim tr As Double = m(0) + m(5) + m(10)
        Dim c As Double = Math.Max(-1, Math.Min(1, (tr - 1) / 2))
        Dim t As Double = Math.Acos(c)
        ' Column-vector entries R(i,j) are m(j*4+i).
        Dim x As Double = m(6) - m(9), y As Double = m(8) - m(2), z As Double = m(1) - m(4)
        Dim l As Double = Math.Sqrt(x * x + y * y + z * z)
        If t < 1.0E-9 Then
            ax = 0 : ay = 0 : az = 1 : angleDeg = 0
        ElseIf l > 1.0E-9 Then
            ax = x / l : ay = y / l : az = z / l : angleDeg = t * 180 / Math.PI
        Else
            ' 180 degrees: the axis comes from the diagonal.
            ax = Math.Sqrt(Math.Max(0, (m(0) + 1) / 2))
            ay = Math.Sqrt(Math.Max(0, (m(5) + 1) / 2))
            az = Math.Sqrt(Math.Max(0, (m(10) + 1) / 2))
            If ax > 1.0E-9 Then
                If m(1) < 0 Then ay = -ay
                If m(2) < 0 Then az = -az
            ElseIf ay > 1.0E-9 AndAlso m(6) < 0 Then
                az = -az
            End If
            angleDeg = 180
        End If
    End Sub

    Public Function TransformPoint(m() As Double, p() As Double) As Double()
        Return New Double() {
            p(0) * m(0) + p(1) * m(4) + p(2) * m(8) + m(12),
            p(0) * m(1) + p(1) * m(5) + p(2) * m(9) + m(13),
            p(0) * m(2) + p(1) * m(6) + p(2) * m(10) + m(14)}
    End Function

    Public Function TransformVector(m() As Double, v() As Double) As Double()
        Return New Double() {
            v(0) * m(0) + v(1) * m(4) + v(2) * m(8),
            v(0) * m(1) + v(1) * m(5) + v(2) * m(9),
            v(0) * m(2) + v(1) * m(6) + v(2) * m(10)}
    End Function

    Public Function Dot(a() As Double, b() As Double) As Double
        Return a(0) * b(0) + a(1) * b(1) + a(2) * b(2)
    End Function

    Public Function Cross(a() As Double, b() As Double) As Double()
        Return New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
    End Function

    Public Function Length(a() As Double) As Double
        Return Math.Sqrt(Dot(a, a))
    End Function

    Public Function Normalize(a() As Double) As Double()
        Dim l As Double = Length(a)
        If l < 1.0E-300 Then Return New Double() {0, 0, 0}
        Return New Double() {a(0) / l, a(1) / l, a(2) / l}
    End Function

    ''' <summary>Parses "x,y,z" (invariant culture); missing parts are 0.</summary>
    Public Function ParseVec(s As String, Optional n As Integer = 3) As Double()
        Dim r(n - 1) As Double
        If String.IsNullOrEmpty(s) Then Return r
        Dim parts() As String = s.Split(","c)
        For i As Integer = 0 To Math.Min(n, parts.Length) - 1
            r(i) = Double.Parse(parts(i).Trim(), Globalization.CultureInfo.InvariantCulture)
        Next
        Return r
    End Function

    Public Function Num(d As Double) As String
        Return d.ToString("R", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function FormatVec(v() As Double) As String
        Return String.Join(",", v.Select(Function(d) Num(d)))
    End Function

End Module
