' Stands in for the WW.Math and WW.Math.Geometry namespaces of the CadLib DXF/DWG library: points,
' vectors, sizes, 4x4 matrices (column vectors, translation in M03/M13/M23), bounding boxes and a 2D
' segment, with the members the suite calls.
Imports System.Globalization

Namespace WW.Math

    Public Structure Point2D
        Public X As Double
        Public Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Sub New(ByVal p As Point2D)
            X = p.X
            Y = p.Y
        End Sub

        Public Shared Operator -(ByVal a As Point2D, ByVal b As Point2D) As Vector2D
            Return New Vector2D(a.X - b.X, a.Y - b.Y)
        End Operator

        Public Shared Operator +(ByVal a As Point2D, ByVal v As Vector2D) As Point2D
            Return New Point2D(a.X + v.X, a.Y + v.Y)
        End Operator

        Public Shared Operator =(ByVal a As Point2D, ByVal b As Point2D) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator

        Public Shared Operator <>(ByVal a As Point2D, ByVal b As Point2D) As Boolean
            Return Not a = b
        End Operator

        Public Shared Widening Operator CType(ByVal p As System.Drawing.Point) As Point2D
            Return New Point2D(p.X, p.Y)
        End Operator

        Public Shared Widening Operator CType(ByVal p As Point2D) As Point3D
            Return New Point3D(p.X, p.Y, 0)
        End Operator

        Public Shared Narrowing Operator CType(ByVal p As Point2D) As System.Drawing.Point
            Return New System.Drawing.Point(CInt(System.Math.Round(p.X)), CInt(System.Math.Round(p.Y)))
        End Operator

        Public Shared Narrowing Operator CType(ByVal p As Point2D) As System.Drawing.PointF
            Return New System.Drawing.PointF(CSng(p.X), CSng(p.Y))
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0}, {1})", X, Y)
        End Function
    End Structure

    Public Structure Point3D
        Public X As Double
        Public Y As Double
        Public Z As Double

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared Function AreApproxEqual(ByVal a As Point3D, ByVal b As Point3D) As Boolean
            Return MathUtil.AreApproxEqual(a.X, b.X) AndAlso MathUtil.AreApproxEqual(a.Y, b.Y) AndAlso MathUtil.AreApproxEqual(a.Z, b.Z)
        End Function

        Public Shared Operator -(ByVal a As Point3D, ByVal b As Point3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator +(ByVal a As Point3D, ByVal v As Vector3D) As Point3D
            Return New Point3D(a.X + v.X, a.Y + v.Y, a.Z + v.Z)
        End Operator

        Public Shared Operator -(ByVal a As Point3D, ByVal v As Vector3D) As Point3D
            Return New Point3D(a.X - v.X, a.Y - v.Y, a.Z - v.Z)
        End Operator

        Public Shared Operator =(ByVal a As Point3D, ByVal b As Point3D) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator

        Public Shared Operator <>(ByVal a As Point3D, ByVal b As Point3D) As Boolean
            Return Not a = b
        End Operator

        Public Shared Widening Operator CType(ByVal p As Point3D) As Vector3D
            Return New Vector3D(p.X, p.Y, p.Z)
        End Operator

        Public Shared Narrowing Operator CType(ByVal p As Point3D) As Point2D
            Return New Point2D(p.X, p.Y)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "({0}, {1}, {2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Vector2D
        Public X As Double
        Public Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Shared Function CrossProduct(ByVal a As Vector2D, ByVal b As Vector2D) As Double
            Return a.X * b.Y - a.Y * b.X
        End Function

        Public Shared Function Subtract(ByVal a As Vector2D, ByVal b As Vector2D) As Vector2D
            Return New Vector2D(a.X - b.X, a.Y - b.Y)
        End Function

        Public Shared Operator *(ByVal s As Double, ByVal v As Vector2D) As Vector2D
            Return New Vector2D(s * v.X, s * v.Y)
        End Operator

        Public Shared Operator *(ByVal v As Vector2D, ByVal s As Double) As Vector2D
            Return New Vector2D(s * v.X, s * v.Y)
        End Operator

        Public Shared Operator +(ByVal a As Vector2D, ByVal b As Vector2D) As Vector2D
            Return New Vector2D(a.X + b.X, a.Y + b.Y)
        End Operator

        Public Shared Operator -(ByVal a As Vector2D, ByVal b As Vector2D) As Vector2D
            Return New Vector2D(a.X - b.X, a.Y - b.Y)
        End Operator
    End Structure

    Public Structure Vector3D
        Public X As Double
        Public Y As Double
        Public Z As Double

        Public Shared ReadOnly Zero As New Vector3D(0, 0, 0)

        Public Sub New(ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Friend ReadOnly Property Length As Double
            Get
                Return System.Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property

        Public Shared Operator +(ByVal a As Vector3D, ByVal b As Vector3D) As Vector3D
            Return New Vector3D(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator -(ByVal a As Vector3D, ByVal b As Vector3D) As Vector3D
            Return New Vector3D(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator *(ByVal s As Double, ByVal v As Vector3D) As Vector3D
            Return New Vector3D(s * v.X, s * v.Y, s * v.Z)
        End Operator

        Public Shared Operator *(ByVal v As Vector3D, ByVal s As Double) As Vector3D
            Return New Vector3D(s * v.X, s * v.Y, s * v.Z)
        End Operator
    End Structure

    Public Structure Size2D
        Public X As Double
        Public Y As Double

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public NotInheritable Class MathUtil
        Private Sub New()
        End Sub

        Public Shared Function AreApproxEqual(ByVal a As Double, ByVal b As Double) As Boolean
            Return System.Math.Abs(a - b) <= 0.000001 * System.Math.Max(1.0, System.Math.Max(System.Math.Abs(a), System.Math.Abs(b)))
        End Function
    End Class

    ''' <summary>A 4x4 matrix applied to column vectors: p' = M * p.</summary>
    Public Structure Matrix4D
        Public M00, M01, M02, M03 As Double
        Public M10, M11, M12, M13 As Double
        Public M20, M21, M22, M23 As Double
        Public M30, M31, M32, M33 As Double

        Friend Sub New(ByVal v As Double(,))
            M00 = v(0, 0) : M01 = v(0, 1) : M02 = v(0, 2) : M03 = v(0, 3)
            M10 = v(1, 0) : M11 = v(1, 1) : M12 = v(1, 2) : M13 = v(1, 3)
            M20 = v(2, 0) : M21 = v(2, 1) : M22 = v(2, 2) : M23 = v(2, 3)
            M30 = v(3, 0) : M31 = v(3, 1) : M32 = v(3, 2) : M33 = v(3, 3)
        End Sub

        Public Shared ReadOnly Property Identity As Matrix4D
            Get
                Dim m As New Matrix4D
                m.M00 = 1 : m.M11 = 1 : m.M22 = 1 : m.M33 = 1
                Return m
            End Get
        End Property

        Friend Function ToArray() As Double(,)
            Return New Double(,) {{M00, M01, M02, M03}, {M10, M11, M12, M13}, {M20, M21, M22, M23}, {M30, M31, M32, M33}}
        End Function

        Public Shared Operator *(ByVal a As Matrix4D, ByVal b As Matrix4D) As Matrix4D
            Dim x = a.ToArray(), y = b.ToArray()
            Dim r(3, 3) As Double
            For i = 0 To 3
                For j = 0 To 3
                    Dim s As Double = 0
                    For k = 0 To 3
                        s += x(i, k) * y(k, j)
                    Next
                    r(i, j) = s
                Next
            Next
            Return New Matrix4D(r)
        End Operator

        ''' <summary>Gauss-Jordan inverse with partial pivoting; a singular matrix throws.</summary>
        Public Function GetInverse() As Matrix4D
            Dim a = ToArray()
            Dim r = Identity.ToArray()
            For c = 0 To 3
                Dim p = c
                For i = c + 1 To 3
                    If System.Math.Abs(a(i, c)) > System.Math.Abs(a(p, c)) Then p = i
                Next
                If System.Math.Abs(a(p, c)) < 1.0E-300 Then Throw New InvalidOperationException("Matrix is singular.")
                If p <> c Then
                    For j = 0 To 3
                        Dim t = a(c, j) : a(c, j) = a(p, j) : a(p, j) = t
                        t = r(c, j) : r(c, j) = r(p, j) : r(p, j) = t
                    Next
                End If
                Dim d = a(c, c)
                For j = 0 To 3
                    a(c, j) /= d
                    r(c, j) /= d
                Next
                For i = 0 To 3
                    If i <> c Then
                        Dim f = a(i, c)
                        If f <> 0 Then
                            For j = 0 To 3
                                a(i, j) -= f * a(c, j)
                                r(i, j) -= f * r(c, j)
                            Next
                        End If
                    End If
                Next
            Next
            Return New Matrix4D(r)
        End Function

        Public Function Transform(ByVal p As Point3D) As Point3D
            Dim x = M00 * p.X + M01 * p.Y + M02 * p.Z + M03
            Dim y = M10 * p.X + M11 * p.Y + M12 * p.Z + M13
            Dim z = M20 * p.X + M21 * p.Y + M22 * p.Z + M23
            Dim w = M30 * p.X + M31 * p.Y + M32 * p.Z + M33
            If w <> 0 AndAlso w <> 1 Then Return New Point3D(x / w, y / w, z / w)
            Return New Point3D(x, y, z)
        End Function

        Public Function Transform(ByVal p As Point2D) As Point2D
            Dim r = Transform(New Point3D(p.X, p.Y, 0))
            Return New Point2D(r.X, r.Y)
        End Function

        Public Function Transform(ByVal v As Vector3D) As Vector3D
            Return New Vector3D(M00 * v.X + M01 * v.Y + M02 * v.Z, M10 * v.X + M11 * v.Y + M12 * v.Z, M20 * v.X + M21 * v.Y + M22 * v.Z)
        End Function

        Public Function TransformTo2D(ByVal p As Point3D) As Point2D
            Dim r = Transform(p)
            Return New Point2D(r.X, r.Y)
        End Function

        Public Function TransformTo2D(ByVal p As Point2D) As Point2D
            Return Transform(p)
        End Function
    End Structure

    Public NotInheritable Class Transformation4D
        Private Sub New()
        End Sub

        Public Shared Function Translation(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Matrix4D
            Dim m = Matrix4D.Identity
            m.M03 = x : m.M13 = y : m.M23 = z
            Return m
        End Function

        Public Shared Function Translation(ByVal v As Vector3D) As Matrix4D
            Return Translation(v.X, v.Y, v.Z)
        End Function

        Public Shared Function Scaling(ByVal s As Double) As Matrix4D
            Return Scaling(s, s, s)
        End Function

        Friend Shared Function Scaling(ByVal sx As Double, ByVal sy As Double, ByVal sz As Double) As Matrix4D
            Dim m = Matrix4D.Identity
            m.M00 = sx : m.M11 = sy : m.M22 = sz
            Return m
        End Function

        Friend Shared Function RotateZ(ByVal radians As Double) As Matrix4D
            Dim m = Matrix4D.Identity
            Dim c = System.Math.Cos(radians), s = System.Math.Sin(radians)
            m.M00 = c : m.M01 = -s : m.M10 = s : m.M11 = c
            Return m
        End Function
    End Class

    ''' <summary>An axis-aligned box; a new box holds no point until one is added.</summary>
    Public Class Bounds3D
        Private m_bInitialized As Boolean
        Private m_cMin As Point3D
        Private m_cMax As Point3D

        Public Sub New()
        End Sub

        Public Sub New(ByVal p1 As Point3D, ByVal p2 As Point3D)
            Update(p1)
            Update(p2)
        End Sub

        Public Sub New(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double)
            Me.New(New Point3D(x1, y1, z1), New Point3D(x2, y2, z2))
        End Sub

        Friend ReadOnly Property Initialized As Boolean
            Get
                Return m_bInitialized
            End Get
        End Property

        Friend Sub Update(ByVal p As Point3D)
            If Not m_bInitialized Then
                m_cMin = p
                m_cMax = p
                m_bInitialized = True
            Else
                m_cMin = New Point3D(System.Math.Min(m_cMin.X, p.X), System.Math.Min(m_cMin.Y, p.Y), System.Math.Min(m_cMin.Z, p.Z))
                m_cMax = New Point3D(System.Math.Max(m_cMax.X, p.X), System.Math.Max(m_cMax.Y, p.Y), System.Math.Max(m_cMax.Z, p.Z))
            End If
        End Sub

        Public ReadOnly Property Min As Point3D
            Get
                Return m_cMin
            End Get
        End Property

        Public ReadOnly Property Max As Point3D
            Get
                Return m_cMax
            End Get
        End Property

        Public ReadOnly Property Corner1 As Point3D
            Get
                Return m_cMin
            End Get
        End Property

        Public ReadOnly Property Corner2 As Point3D
            Get
                Return m_cMax
            End Get
        End Property

        Public ReadOnly Property Center As Point3D
            Get
                Return New Point3D((m_cMin.X + m_cMax.X) / 2, (m_cMin.Y + m_cMax.Y) / 2, (m_cMin.Z + m_cMax.Z) / 2)
            End Get
        End Property

        Public ReadOnly Property Delta As Vector3D
            Get
                Return m_cMax - m_cMin
            End Get
        End Property
    End Class

End Namespace

Namespace WW.Math.Geometry

    Public Class Segment2D
        Private ReadOnly m_cStart As Point2D
        Private ReadOnly m_cEnd As Point2D

        Public Sub New(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
            m_cStart = New Point2D(x1, y1)
            m_cEnd = New Point2D(x2, y2)
        End Sub

        ''' <summary>The point of the segment nearest to p (an end point beyond either end).</summary>
        Public Function GetClosestPoint(ByVal p As Point2D) As Point2D
            Dim d = m_cEnd - m_cStart
            Dim l2 = d.X * d.X + d.Y * d.Y
            If l2 = 0 Then Return m_cStart
            Dim t = ((p.X - m_cStart.X) * d.X + (p.Y - m_cStart.Y) * d.Y) / l2
            t = System.Math.Max(0.0, System.Math.Min(1.0, t))
            Return m_cStart + t * d
        End Function
    End Class

End Namespace
