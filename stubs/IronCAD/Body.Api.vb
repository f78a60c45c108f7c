' Part of the IronCAD stand-in (see Program.vb): the body of a part (IZBody, IZBodyEdge, IZBodyFace)
' built from the edges and faces the scene file lists for it, in the part's coordinates (as the
' hook's hit data; the callers carry points to global through the part's transform). Faces are
' bounded as a body's are, by the circle edges the scene gives them (faces="..."): a plane face lies
' inside a circle the body lies within (its box across the circle's axis is no wider than the
' circle: a shaft's end disk) and outside any other (a plate round a bore); a face answers a
' closest-point query only where the point's foot on its surface lies on it, else the point is
' nearest to an edge. A point as near to a face as to an edge of it is on the face.
Imports interop.ICApiIronCAD

Public Class HostBody
    Implements IZBody, IZBodyEdge, IZBodyFace

    Public ReadOnly Part As HostShape

    Public Sub New(part As HostShape)
        Me.Part = part
    End Sub

    Private Function Edge(id As Integer) As HostEntity
        Return Part.Edges.FirstOrDefault(Function(e) e.Id = id)
    End Function

    Private Function Face(id As Integer) As HostEntity
        Return Part.Faces.FirstOrDefault(Function(e) e.Id = id)
    End Function

    Private Function GP(p() As Double) As ZMathPoint
        Return New ZMathPoint(p(0), p(1), p(2))
    End Function

    Private Function GV(v() As Double) As ZMathVector
        Dim g() As Double = MathUtil.Normalize(v)
        Return New ZMathVector(g(0), g(1), g(2))
    End Function

    ' ---- IZBody --------------------------------------------------------------------------------

    Public Function GetFaceIds() As Object Implements IZBody.GetFaceIds
        Return Part.Faces.Select(Function(f) f.Id).ToArray()
    End Function

    Public Function GetEdgeIds() As Object Implements IZBody.GetEdgeIds
        Return Part.Edges.Select(Function(e) e.Id).ToArray()
    End Function

    ''' <summary>The edges as edge curves.</summary>
    Public Function GetEdges() As IZArray Implements IZBody.GetEdges
        Return New HostArray(Part.Edges.Select(Function(e) CObj(New HostEdgeCurve(Me, e))))
    End Function

    ''' <summary>The part's box (global) brought into the part's coordinates.</summary>
    Public Function GetBoundingBox() As Object Implements IZBody.GetBoundingBox
        Dim g() As Double = Part.BoundingBox(), m() As Double = MathUtil.Invert(Part.GlobalMatrix)
        If g Is Nothing Then Return New Double() {0, 0, 0, 0, 0, 0}
        Dim b() As Double = {Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MinValue}
        For i As Integer = 0 To 7
            Dim p() As Double = MathUtil.TransformPoint(m, {g(If((i And 1) = 0, 0, 3)), g(If((i And 2) = 0, 1, 4)), g(If((i And 4) = 0, 2, 5))})
            For k As Integer = 0 To 2
                b(k) = Math.Min(b(k), p(k)) : b(k + 3) = Math.Max(b(k + 3), p(k))
            Next
        Next
        Return b
    End Function

    ''' <summary>The face or edge whose point lies nearest (a circle's nearest rim point); faces first, an edge wins only when nearer.</summary>
    Public Sub FindClosestToPoint(p As IZMathPoint, ByRef distance As Double, ByRef closest As ZMathPoint, ByRef entityType As eZEntityType, ByRef entityId As Integer, ByRef normal As ZMathVector) Implements IZBody.FindClosestToPoint
        Dim q() As Double = {p.X, p.Y, p.Z}
        distance = Double.MaxValue
        For Each isEdge In {False, True}
            For Each e In If(isEdge, Part.Edges, Part.Faces)
                Dim c() As Double = ClosestOn(e, q)
                If c Is Nothing Then Continue For
                Dim d As Double = MathUtil.Length({c(0) - q(0), c(1) - q(1), c(2) - q(2)})
                If d < distance - 0.000000001 Then
                    distance = d
                    closest = New ZMathPoint(c(0), c(1), c(2))
                    entityType = If(isEdge, eZEntityType.Z_ENTITY_EDGE, eZEntityType.Z_ENTITY_FACE)
                    entityId = e.Id
                    normal = GV(e.Normal)
                End If
            Next
        Next
        If distance = Double.MaxValue Then distance = 0
    End Sub

    ''' <summary>The nearest point of the entity to q (the part's coordinates): circles by their rim, planes by projection (Nothing off the face).</summary>
    Private Function ClosestOn(e As HostEntity, q() As Double) As Double()
        Dim c() As Double = e.Point
        Dim n() As Double = MathUtil.Normalize(e.Normal)
        Dim d() As Double = {q(0) - c(0), q(1) - c(1), q(2) - c(2)}
        Select Case e.Geometry
            Case "circle", "arc", "cylinder"
                Dim h As Double = MathUtil.Dot(d, n)
                Dim r() As Double = {d(0) - n(0) * h, d(1) - n(1) * h, d(2) - n(2) * h}
                Dim rl As Double = MathUtil.Length(r)
                If rl < 1.0E-15 Then Return c
                Dim k As Double = e.Radius / rl
                Dim onRim() As Double = {c(0) + r(0) * k, c(1) + r(1) * k, c(2) + r(2) * k}
                If e.Geometry = "cylinder" Then Return {onRim(0) + n(0) * h, onRim(1) + n(1) * h, onRim(2) + n(2) * h}
                Return onRim
            Case "line"
                Dim b() As Double = e.End
                Dim ab() As Double = {b(0) - c(0), b(1) - c(1), b(2) - c(2)}
                Dim l2 As Double = MathUtil.Dot(ab, ab)
                Dim t As Double = If(l2 > 0, Math.Max(0, Math.Min(1, MathUtil.Dot(d, ab) / l2)), 0)
                Return {c(0) + ab(0) * t, c(1) + ab(1) * t, c(2) + ab(2) * t}
            Case "plane"
                Dim h As Double = MathUtil.Dot(d, n)
                Dim f() As Double = {q(0) - n(0) * h, q(1) - n(1) * h, q(2) - n(2) * h}
                Dim box() As Double = CType(GetBoundingBox(), Double())
                For Each b In Part.Edges.Where(Function(x) x.Geometry = "circle" AndAlso x.Faces.Contains(e.Id))
                    Dim bc() As Double = b.Point
                    Dim bn() As Double = MathUtil.Normalize(b.Normal)
                    Dim bd() As Double = {f(0) - bc(0), f(1) - bc(1), f(2) - bc(2)}
                    Dim bh As Double = MathUtil.Dot(bd, bn)
                    Dim rd As Double = MathUtil.Length({bd(0) - bn(0) * bh, bd(1) - bn(1) * bh, bd(2) - bn(2) * bh})
                    Dim bWithin As Boolean = Enumerable.Range(0, 3).All(Function(k) Math.Abs(bn(k)) > 0.5 OrElse box(k + 3) - box(k) <= 2 * b.Radius + 0.000000001)
                    If If(bWithin, rd > b.Radius + 0.000000001, rd < b.Radius - 0.000000001) Then Return Nothing
                Next
                Return f
            Case Else
                Return c
        End Select
    End Function

    ' ---- IZBodyEdge ----------------------------------------------------------------------------

    Public Sub GetEdgeFaceIds(id As Integer, ByRef faceIds As Object) Implements IZBodyEdge.GetEdgeFaceIds
        Dim e As HostEntity = Edge(id)
        faceIds = If(e Is Nothing, New Integer() {}, e.Faces)
    End Sub

    ''' <summary>Point and direction at the parameter t (0 start, 0.5 middle, 1 end).</summary>
    Public Sub EdgeAt(e As HostEntity, t As Double, ByRef p As ZMathPoint, ByRef dir As ZMathVector)
        If e.Geometry = "line" Then
            p = GP({e.Point(0) + (e.End(0) - e.Point(0)) * t, e.Point(1) + (e.End(1) - e.Point(1)) * t, e.Point(2) + (e.End(2) - e.Point(2)) * t})
            dir = GV({e.End(0) - e.Point(0), e.End(1) - e.Point(1), e.End(2) - e.Point(2)})
        Else
            Dim n() As Double = MathUtil.Normalize(e.Normal)
            Dim u() As Double = MathUtil.Normalize(MathUtil.Cross(n, If(Math.Abs(n(0)) < 0.9, {1.0, 0, 0}, {0, 1.0, 0})))
            Dim v() As Double = MathUtil.Cross(n, u)
            Dim a As Double = 2 * Math.PI * t
            p = GP({e.Point(0) + e.Radius * (u(0) * Math.Cos(a) + v(0) * Math.Sin(a)), e.Point(1) + e.Radius * (u(1) * Math.Cos(a) + v(1) * Math.Sin(a)), e.Point(2) + e.Radius * (u(2) * Math.Cos(a) + v(2) * Math.Sin(a))})
            dir = GV({-u(0) * Math.Sin(a) + v(0) * Math.Cos(a), -u(1) * Math.Sin(a) + v(1) * Math.Cos(a), -u(2) * Math.Sin(a) + v(2) * Math.Cos(a)})
        End If
    End Sub

    Public Sub GetEdgeMidInfo(id As Integer, ByRef p As ZMathPoint, ByRef dir As ZMathVector) Implements IZBodyEdge.GetEdgeMidInfo
        EdgeAt(Edge(id), 0.5, p, dir)
    End Sub

    Public Sub GetEdgeStartInfo(id As Integer, ByRef p As ZMathPoint, ByRef dir As ZMathVector) Implements IZBodyEdge.GetEdgeStartInfo
        EdgeAt(Edge(id), 0, p, dir)
    End Sub

    Public Sub GetEdgeEndInfo(id As Integer, ByRef p As ZMathPoint, ByRef dir As ZMathVector) Implements IZBodyEdge.GetEdgeEndInfo
        EdgeAt(Edge(id), 1, p, dir)
    End Sub

    Default Public ReadOnly Property CurveType(id As Integer) As eZCurve3DType Implements IZBodyEdge.CurveType
        Get
            Return EdgeType(id)
        End Get
    End Property

    Public Function EdgeType(id As Integer) As eZCurve3DType Implements IZBodyEdge.EdgeType
        Dim e As HostEntity = Edge(id)
        If e Is Nothing Then Return eZCurve3DType.Z_CURVE3D_UNKNOWN
        Select Case e.Geometry
            Case "line" : Return eZCurve3DType.Z_CURVE3D_LINE
            Case "circle", "arc" : Return eZCurve3DType.Z_CURVE3D_CIRCLE
            Case Else : Return eZCurve3DType.Z_CURVE3D_UNKNOWN
        End Select
    End Function

    Public Sub GetCircleData(id As Integer, ByRef reversed As Boolean, ByRef center As ZMathPoint, ByRef axis As ZMathVector, ByRef radius As Double) Implements IZBodyEdge.GetCircleData
        Dim e As HostEntity = Edge(id)
        reversed = False
        center = GP(e.Point)
        axis = GV(e.Normal)
        radius = e.Radius
    End Sub

    ' ---- IZBodyFace ----------------------------------------------------------------------------

    Public Sub GetFaceMidInfo(id As Integer, ByRef p As ZMathPoint, ByRef dir As ZMathVector) Implements IZBodyFace.GetFaceMidInfo
        Dim f As HostEntity = Face(id)
        p = GP(f.Point)
        dir = GV(f.Normal)
    End Sub

    Public Function GetFace(id As Integer) As ZFace Implements IZBodyFace.GetFace
        Return New HostFace(Me, Face(id))
    End Function

    Public Function GetFaceEdgeIds(id As Integer) As Object Implements IZBodyFace.GetFaceEdgeIds
        Return Part.Edges.Where(Function(e) e.Faces.Contains(id)).Select(Function(e) e.Id).ToArray()
    End Function

    ''' <summary>The face's inner loops: each circle (a hole's rim) bounding it is one loop.</summary>
    Public Function GetInnerEdgeIds(id As Integer) As Object Implements IZBodyFace.GetInnerEdgeIds
        Return Part.Edges.Where(Function(e) e.Faces.Contains(id) AndAlso e.Geometry = "circle").Select(Function(e) New Integer() {e.Id}).ToArray()
    End Function

    ''' <summary>The face's own box: a plane face across an axis is the body's box flattened onto its plane; any other face gets the body's box.</summary>
    Public Function GetFaceBoundingBox(id As Integer) As Object Implements IZBodyFace.GetFaceBoundingBox
        Dim b() As Double = CType(CType(GetBoundingBox(), Double()).Clone(), Double())
        Dim f As HostEntity = Face(id)
        If f Is Nothing OrElse f.Geometry <> "plane" Then Return b
        Dim n As ZMathVector = GV(f.Normal), p As ZMathPoint = GP(f.Point)
        Dim dN() As Double = {n.X, n.Y, n.Z}, dP() As Double = {p.X, p.Y, p.Z}
        For k As Integer = 0 To 2
            If Math.Abs(Math.Abs(dN(k)) - 1) < 0.000001 Then b(k) = dP(k) : b(k + 3) = dP(k)
        Next
        Return b
    End Function

    Public ReadOnly Property SurfaceType(id As Integer) As eZSurfaceType Implements IZBodyFace.SurfaceType
        Get
        Dim f As HostEntity = Face(id)
        If f Is Nothing Then Return eZSurfaceType.Z_SURFACE_UNKNOWN
        Select Case f.Geometry
            Case "plane" : Return eZSurfaceType.Z_SURFACE_PLANE
            Case "cylinder" : Return eZSurfaceType.Z_SURFACE_CYLINDER
            Case "sphere" : Return eZSurfaceType.Z_SURFACE_SPHERE
            Case Else : Return eZSurfaceType.Z_SURFACE_UNKNOWN
        End Select
        End Get
    End Property

    Public Sub GetCylinderData(id As Integer, ByRef reversed As Boolean, ByRef center As ZMathPoint, ByRef axis As ZMathVector, ByRef radius As Double) Implements IZBodyFace.GetCylinderData
        Dim f As HostEntity = Face(id)
        reversed = False
        center = GP(f.Point)
        axis = GV(f.Normal)
        radius = f.Radius
    End Sub

    Public Sub GetSphereData(id As Integer, ByRef reversed As Boolean, ByRef center As ZMathPoint, ByRef radius As Double) Implements IZBodyFace.GetSphereData
        Dim f As HostEntity = Face(id)
        reversed = False
        center = GP(f.Point)
        radius = f.Radius
    End Sub

    Public Function GetSurfaceFinish(id As Integer, create As Boolean) As IZSurfaceFinish Implements IZBodyFace.GetSurfaceFinish
        Return Part.Finish
    End Function
End Class

''' <summary>A face of a body: its area from the sizebox (plane: length x width; cylinder: its mantle).</summary>
Public Class HostFace
    Implements ZFace

    Private ReadOnly m_body As HostBody
    Private ReadOnly m_f As HostEntity

    Public Sub New(body As HostBody, f As HostEntity)
        m_body = body
        m_f = f
    End Sub

    Public Sub GetArea(accuracy As Double, ByRef achieved As Double, ByRef area As Double) Implements IZFace.GetArea
        Dim sz() As Double = m_body.Part.Size
        achieved = accuracy
        Select Case If(m_f Is Nothing, "", m_f.Geometry)
            Case "cylinder" : area = 2 * Math.PI * m_f.Radius * sz(2)
            Case "sphere" : area = 4 * Math.PI * m_f.Radius * m_f.Radius
            Case Else : area = sz(0) * sz(1)
        End Select
    End Sub
End Class

''' <summary>An edge as a curve over the parameter range 0 to 1.</summary>
Public Class HostEdgeCurve
    Implements IZEdgeCurve

    Private ReadOnly m_body As HostBody
    Public ReadOnly Entity As HostEntity

    Public Sub New(body As HostBody, e As HostEntity)
        m_body = body
        Entity = e
    End Sub

    Public Sub GetParameterRange(ByRef t0 As Double, ByRef t1 As Double) Implements IZEdgeCurve.GetParameterRange
        t0 = 0 : t1 = 1
    End Sub

    Public Sub GetLength(t0 As Double, t1 As Double, ByRef length As Double) Implements IZEdgeCurve.GetLength
        Dim full As Double
        If Entity.Geometry = "line" Then
            full = MathUtil.Length({Entity.End(0) - Entity.Point(0), Entity.End(1) - Entity.Point(1), Entity.End(2) - Entity.Point(2)})
        Else
            full = 2 * Math.PI * Entity.Radius
        End If
        length = full * Math.Abs(t1 - t0)
    End Sub

    Public Sub Evaluate(t As Double, ByRef p As ZMathPoint, ByRef d1 As ZMathVector, ByRef d2 As ZMathVector) Implements IZEdgeCurve.Evaluate
        m_body.EdgeAt(Entity, t, p, d1)
        d2 = New ZMathVector(0, 0, 0)
    End Sub
End Class
