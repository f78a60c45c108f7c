' Part of the IronCAD stand-in (see Program.vb): plain geometry. Elements are their boxes (sizebox
' through the global transform): a ray hits a box, two parts interfere when their boxes overlap.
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

    ''' <summary>True when the two boxes overlap with a positive volume.</summary>
    Public Function Interfere(a As HostShape, b As HostShape) As Boolean
        If a Is Nothing OrElse b Is Nothing OrElse a Is b Then Return False
        Dim ba() As Double = a.BoundingBox(), bb() As Double = b.BoundingBox()
        If ba Is Nothing OrElse bb Is Nothing Then Return False
        For k As Integer = 0 To 2
            If Math.Min(ba(k + 3), bb(k + 3)) - Math.Max(ba(k), bb(k)) <= 1.0E-12 Then Return False
        Next
        Return True
    End Function

End Module
