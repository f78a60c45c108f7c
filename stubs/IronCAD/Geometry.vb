' Part of the IronCAD stand-in (see Program.vb): plain geometry. Elements are their boxes (sizebox,
' or the outline a shape is drawn with, through the global transform): a ray hits a box, two parts
' interfere when their boxes overlap and, where a body is round (a cylinder, a ring, a bore) or
' drawn, when a point lies inside both.
Public Module Geometry

    ''' <summary>One ray hit: the element, the point where the ray enters or leaves its box, the box face's normal.</summary>
    Public Class RayHit
        Public Property Element As HostShape
        Public Property Point As Double()
        Public Property Normal As Double()
        Public Property Distance As Double
    End Class

    ''' <summary>The elements with a body (a sizebox, or a part's shapes) whose boxes the ray (a cylinder of the radius) meets, nearest first: where the ray enters each and where it leaves it.</summary>
    Public Function RayTest(doc As HostDoc, p() As Double, d() As Double, Optional radius As Double = 0, Optional ignore As HostShape = Nothing) As List(Of RayHit)
        Dim hits As New List(Of RayHit)
        d = MathUtil.Normalize(d)
        For Each e In doc.AllElements()
            If e.Suppressed OrElse e.Hidden OrElse e Is ignore Then Continue For
            ' Bodies are hit: a shape inside a part is part of the part's body.
            If e.OwnerPart IsNot Nothing AndAlso e.OwnerPart IsNot e Then Continue For
            ' A sizebox is the body; the shapes inside (holes) do not widen it. A part without a
            ' sizebox of its own is the body of its shapes, and the part is what is hit.
            Dim b() As Double = e.BoundingBox(False)
            If b Is Nothing AndAlso e.IsPart Then b = e.BoundingBox()
            If b Is Nothing Then Continue For
            Dim tMin As Double = Double.MinValue, tMax As Double = Double.MaxValue, axis As Integer = -1, sign As Double = 0, axisOut As Integer = -1, signOut As Double = 0
            Dim miss As Boolean = False
            For k As Integer = 0 To 2
                ' The ray is a cylinder: the box grows by the radius across the ray, not along it.
                Dim w As Double = radius * Math.Sqrt(Math.Max(0, 1 - d(k) * d(k)))
                Dim lo As Double = b(k) - w, hi As Double = b(k + 3) + w
                If Math.Abs(d(k)) < 1.0E-15 Then
                    If p(k) < lo OrElse p(k) > hi Then miss = True
                Else
                    Dim t1 As Double = (lo - p(k)) / d(k), t2 As Double = (hi - p(k)) / d(k)
                    Dim s As Double = -1
                    If t1 > t2 Then
                        Dim t As Double = t1 : t1 = t2 : t2 = t : s = 1
                    End If
                    If t1 > tMin Then tMin = t1 : axis = k : sign = s
                    If t2 < tMax Then tMax = t2 : axisOut = k : signOut = -s
                End If
            Next
            If miss OrElse tMax < Math.Max(tMin, 0) Then Continue For
            Dim t0 As Double = Math.Max(tMin, 0)
            Dim n() As Double = {0, 0, 0}
            If axis >= 0 Then n(axis) = sign Else n = {-d(0), -d(1), -d(2)}
            hits.Add(New RayHit With {.Element = e, .Distance = t0, .Normal = n,
                     .Point = {p(0) + d(0) * t0, p(1) + d(1) * t0, p(2) + d(2) * t0}})
            ' Where the ray leaves the body: a second hit of the same element, as each face the
            ' ray crosses gives one.
            If tMax > t0 + 1.0E-12 AndAlso tMax < Double.MaxValue Then
                Dim nOut() As Double = {0, 0, 0}
                nOut(axisOut) = signOut
                hits.Add(New RayHit With {.Element = e, .Distance = tMax, .Normal = nOut,
                         .Point = {p(0) + d(0) * tMax, p(1) + d(1) * tMax, p(2) + d(2) * tMax}})
            End If
        Next
        Return hits.OrderBy(Function(h) h.Distance).ToList()
    End Function

    ''' <summary>
    ''' True when the two bodies share a volume: their boxes overlap, each box without the other
    ''' (a probe added under the part it probes is not tested against itself), and where a body is
    ''' round, a point of the overlap lies inside both.
    ''' </summary>
    Public Function Interfere(a As HostShape, b As HostShape) As Boolean
        If a Is Nothing OrElse b Is Nothing OrElse a Is b Then Return False
        Dim ba() As Double = a.BoundingBox(True, b), bb() As Double = b.BoundingBox(True, a)
        If ba Is Nothing OrElse bb Is Nothing Then Return False
        Dim o(5) As Double
        For k As Integer = 0 To 2
            o(k) = Math.Max(ba(k), bb(k)) : o(k + 3) = Math.Min(ba(k + 3), bb(k + 3))
            If o(k + 3) - o(k) <= 1.0E-12 Then Return False
        Next
        Dim pa As List(Of Solid) = Solids(a, b), pb As List(Of Solid) = Solids(b, a)
        If Not pa.Concat(pb).Any(Function(p) p.Circles.Count > 0 OrElse p.Loops.Count > 0) Then Return True
        ' Some 100000 points across the overlap, in cells about as deep as wide.
        Dim s As Double = Math.Pow((o(3) - o(0)) * (o(4) - o(1)) * (o(5) - o(2)) / 100000.0, 1 / 3)
        Dim n() As Integer = {0, 1, 2}.Select(Function(k) CInt(Math.Max(1, Math.Min(400, Math.Ceiling((o(k + 3) - o(k)) / s))))).ToArray()
        For i As Integer = 0 To n(0) - 1
            For j As Integer = 0 To n(1) - 1
                For k As Integer = 0 To n(2) - 1
                    Dim g() As Double = {o(0) + (i + 0.5) * (o(3) - o(0)) / n(0), o(1) + (j + 0.5) * (o(4) - o(1)) / n(1), o(2) + (k + 0.5) * (o(5) - o(2)) / n(2)}
                    If pa.Any(Function(p) p.Holds(g)) AndAlso pb.Any(Function(p) p.Holds(g)) Then Return True
                Next
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' A solid of a body: a sizebox in its element's coordinates, round where the element is a
    ''' cylinder shape or its profile is all circles (a ring of two), or where a cylindrical face
    ''' along its Z axis spans the box; a narrower cylindrical face is a bore through it. A shape
    ''' drawn with an outline is that outline over its height, a spin the outline turned about Z.
    ''' </summary>
    Private Class Solid
        Public ToLocal As Double(), Size As Double(), Round As Boolean, Box As Double(), Spin As Boolean
        ''' <summary>The circles (x, y, r): a point within an odd number of them is in a round solid, within an even number in a box.</summary>
        Public Circles As New List(Of Double())
        ''' <summary>The outlines drawn: a point within an odd number of them is in the solid.</summary>
        Public Loops As List(Of List(Of Double()))

        Public Sub New(e As HostShape)
            ToLocal = MathUtil.Invert(e.GlobalMatrix)
            Size = e.Size
            Loops = Outlines(e)
            Box = LocalBox(e, Loops)
            Spin = e.ShapeType = IronCADCOMInterop.EyeShapeTypes.eSpin
            Dim curves = e.Comps.Where(Function(c) c.HasProfile).SelectMany(Function(c) c.Profile.Comps).SelectMany(Function(c) c.Curves).ToList()
            If e.ShapeType = IronCADCOMInterop.EyeShapeTypes.EyeCylinderShape Then
                Circles.Add({0, 0, Size(0) / 2})
            ElseIf curves.All(Function(c) c.Kind = "circle" OrElse c.Kind = "start") Then
                Circles.AddRange(curves.Where(Function(c) c.Kind = "circle").Select(Function(c) c.Args))
            End If
            Round = Circles.Count > 0
            For Each f In e.Faces.Where(Function(x) x.Geometry = "cylinder" AndAlso Math.Abs(x.Normal(2)) > 0.999)
                Dim bSpans As Boolean = 2 * f.Radius >= Math.Min(Size(0), Size(1)) - 1.0E-9
                If Not (bSpans AndAlso Round) Then Circles.Add({f.Point(0), f.Point(1), f.Radius})
                Round = Round OrElse bSpans
            Next
        End Sub

        ''' <summary>Whether the global point lies inside, clear of the surface.</summary>
        Public Function Holds(g() As Double) As Boolean
            Const e As Double = 0.000000001
            Dim q() As Double = MathUtil.TransformPoint(ToLocal, g)
            For k As Integer = 0 To 2
                If q(k) < Box(k) + e OrElse q(k) > Box(k + 3) - e Then Return False
            Next
            If Loops.Count > 0 Then Return Within(Loops, If(Spin, {Math.Sqrt(q(0) ^ 2 + q(1) ^ 2), q(2)}, q))
            Dim iIn As Integer = If(Round, 0, 1)
            For Each c In Circles
                Dim d As Double = Math.Sqrt((q(0) - c(0)) ^ 2 + (q(1) - c(1)) ^ 2)
                If Math.Abs(d - c(2)) < e Then Return False
                If d < c(2) Then iIn += 1
            Next
            Return iIn Mod 2 = 1
        End Function
    End Class

    ''' <summary>
    ''' The closed outlines of the paths a shape's profiles are drawn with (points x, y in metres, arcs
    ''' in steps of some 5 degrees: AddArcTo's bulge is depth over chord, the arc swelling to the left
    ''' of its way when positive; a circle among them is an outline of its own); none where the
    ''' profiles are all circles, which make the round bodies above, nor for a cut, which adds nothing.
    ''' </summary>
    Public Function Outlines(e As HostShape) As List(Of List(Of Double()))
        Dim l As New List(Of List(Of Double()))
        Dim op As HostComponent = e.FindComponent(IronCADCOMInterop.EyeShapeComponentTypes.eyeOperation)
        If op IsNot Nothing AndAlso op.GetDouble(IronCADCOMInterop.EyeSolidComponentVariables.eyesolOperationType) = IronCADCOMInterop.EyeShapeOperationTypes.eyeOperationSubtract Then Return l
        Dim paths = e.Comps.Where(Function(c) c.HasProfile).SelectMany(Function(c) c.Profile.Comps).Where(Function(c) c.Curves.Count > 0).ToList()
        If paths.SelectMany(Function(c) c.Curves).All(Function(c) c.Kind = "circle" OrElse c.Kind = "start") Then Return l
        For Each c In paths
            Dim pts As New List(Of Double())
            For Each cv In c.Curves
                Dim a() As Double = cv.Args
                If cv.Kind = "circle" Then
                    l.Add(Enumerable.Range(0, 72).Select(Function(i) New Double() {a(0) + a(2) * Math.Cos(i * Math.PI / 36), a(1) + a(2) * Math.Sin(i * Math.PI / 36)}).ToList())
                ElseIf cv.Kind = "arc" AndAlso pts.Count > 0 AndAlso a(2) <> 0 Then
                    Dim p0() As Double = pts.Last(), dx As Double = a(0) - p0(0), dy As Double = a(1) - p0(1)
                    Dim ch As Double = Math.Sqrt(dx * dx + dy * dy), sg As Double = Math.Abs(a(2)) * ch, sn As Double = Math.Sign(a(2))
                    If ch = 0 Then Continue For
                    ' The centre lies r - s behind the chord's middle, seen from the arc's top.
                    Dim r As Double = ch * ch / (8 * sg) + sg / 2
                    Dim cx As Double = (p0(0) + a(0)) / 2 - sn * (sg - r) * dy / ch, cy As Double = (p0(1) + a(1)) / 2 + sn * (sg - r) * dx / ch
                    Dim a0 As Double = Math.Atan2(p0(1) - cy, p0(0) - cx), sweep As Double = 4 * Math.Atan(2 * sg / ch)
                    Dim n As Integer = CInt(Math.Ceiling(sweep / (Math.PI / 36)))
                    For i As Integer = 1 To n
                        pts.Add({cx + r * Math.Cos(a0 - sn * sweep * i / n), cy + r * Math.Sin(a0 - sn * sweep * i / n)})
                    Next
                ElseIf cv.Kind = "start" OrElse cv.Kind = "line" OrElse cv.Kind = "arc" Then
                    pts.Add({a(0), a(1)})
                End If
            Next
            If pts.Count > 2 Then l.Add(pts)
        Next
        Return l
    End Function

    ''' <summary>Whether the point (x, y) lies within an odd number of the outlines.</summary>
    Private Function Within(loops As List(Of List(Of Double())), p() As Double) As Boolean
        Dim bIn As Boolean = False
        For Each pts In loops
            For i As Integer = 0 To pts.Count - 1
                Dim a() As Double = pts(i), b() As Double = pts((i + 1) Mod pts.Count)
                If (a(1) > p(1)) <> (b(1) > p(1)) AndAlso p(0) < a(0) + (p(1) - a(1)) * (b(0) - a(0)) / (b(1) - a(1)) Then bIn = Not bIn
            Next
        Next
        Return bIn
    End Function

    ''' <summary>
    ''' A shape's box in its own coordinates (min x,y,z, max x,y,z): its sizebox, centred in length and
    ''' width and rising in height; a drawn shape's outlines over the sizebox height, a spin's turned
    ''' about Z (the outline's x the radius, its y the height). loops: the outlines, where known.
    ''' </summary>
    Public Function LocalBox(e As HostShape, Optional loops As List(Of List(Of Double())) = Nothing) As Double()
        Dim sz() As Double = e.Size
        Dim pts As List(Of Double()) = If(loops, Outlines(e)).SelectMany(Function(x) x).ToList()
        If pts.Count = 0 Then Return {-sz(0) / 2, -sz(1) / 2, Math.Min(0, sz(2)), sz(0) / 2, sz(1) / 2, Math.Max(0, sz(2))}
        If e.ShapeType = IronCADCOMInterop.EyeShapeTypes.eSpin Then
            Dim r As Double = pts.Max(Function(p) Math.Abs(p(0)))
            Return {-r, -r, pts.Min(Function(p) p(1)), r, r, pts.Max(Function(p) p(1))}
        End If
        Return {pts.Min(Function(p) p(0)), pts.Min(Function(p) p(1)), Math.Min(0, sz(2)), pts.Max(Function(p) p(0)), pts.Max(Function(p) p(1)), Math.Max(0, sz(2))}
    End Function

    ''' <summary>The solids of a body, leftOut's not: its sizebox, or without one those of the elements under it (as a ray meets it).</summary>
    Private Function Solids(e As HostShape, leftOut As HostShape) As List(Of Solid)
        Dim l As New List(Of Solid)
        If e Is leftOut OrElse e.Suppressed Then Return l
        Dim sz() As Double = e.Size
        If sz(0) > 0 OrElse sz(1) > 0 OrElse sz(2) > 0 Then
            l.Add(New Solid(e))
        Else
            For Each c In e.Children
                l.AddRange(Solids(c, leftOut))
            Next
        End If
        Return l
    End Function

End Module
