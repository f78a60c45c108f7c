' Builds flat ring-shaped solid bodies, and small rectangular groove sections, through the CAD COM
' interop library from a few diameters, a thickness and a gap width. Each Crea* routine adds a new
' body under the first profile component of parent, then sizes and places it. It traces one closed
' outline of arcs and lines in the profile's 2D coordinates and, except in CreaShaftExt1to9, adds
' two circular holes as separate contours. The Create* functions instead reuse the shape passed
' in: they clear its profile contours, draw a closed cross-section at radius dblDiam/2, mark the
' operation as a union and return that same shape. In every routine iDirection 1 leaves the part
' at Z 0 and any other value shifts it by the thickness, and Update then ResetSizeBox run only
' after every contour is in place.
Imports IronCADCOMInterop

Module GeometryUtils

    ''' <summary>
    ''' Draws a ring whose lug below the bore has a half-round notch of diameter dblDHole cut into
    ''' each side edge instead of separate hole circles. The outline starts on the bore at the right
    ''' edge of the gap, crosses the gap, runs down the left side of the lug, passes along the outer
    ''' arc and comes back up the right side in mirror order, ending where it started so the contour
    ''' is closed.
    ''' </summary>
    Public Sub CreaShaftExt1to9(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                        ByVal dblOpenSpace As Double, ByVal dblExtHole As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)
        'Let's create the shaft and the hole

        'Create a body, set the size box of the body
        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        'Prima faccio il body che e' anche convenient
        'Create a shaft
        Dim x As Double
        Dim y As Double
        Dim ZPos1 As Double

        ' Only the value 1 keeps the body at Z 0; every other value, including 0 or negative
        ' numbers, places it at -dblTh, so dblTh 2 with iDirection 2 gives ZPos1 -2.
        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        ' Item is 1-based here; parent must already hold at least one profile component, otherwise
        ' this lookup fails before anything is created.
        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)

        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()

        ' The size box gets the outer radius as its X and Y half-widths and the thickness as its
        ' depth before any profile exists; ResetSizeBox at the end recomputes it from the finished
        ' outline.
        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)
        ' Set the position of the body
        SetShapePosition(objShape, 0, 0, ZPos1)
        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        ' The profile itself stays at the shape origin, so the Z shift lives only on the shape,
        ' and all outline points below are local X/Y values symmetric about X 0.
        SetShapePosition(objProf, 0, 0, 0)

        ' Half the gap width and the bore radius: with dblOpenSpace 4 and dblDInt 10, x is 2 and y
        ' is 5, so the outline starts at (2, -5).
        x = dblOpenSpace / 2
        y = dblDInt / 2

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()

        objLine.SetStartPoint(x, -y)

        ' The arc ends at the mirror point (-x, -y); its third argument is -dblDInt /
        ' dblOpenSpace, -2.5 in the example, so dblOpenSpace must not be zero or the value becomes
        ' infinite.
        objLine.AddArcTo(-x, -y, -dblDInt / dblOpenSpace)

        ' Runs down the left side of the lug to the top of the notch at depth y + dblExtHole/2 -
        ' dblDHole/2; with dblExtHole 6 and dblDHole 2 that is (-2, -7).
        objLine.AddLineTo(-x, -(y + dblExtHole / 2 - dblDHole / 2))

        ' Both arc endpoints sit dblDHole apart on the same vertical edge, (-2, -7) to (-2, -9) in
        ' the example, so the notch is centred at depth y + dblExtHole/2 on that side.
        objLine.AddArcTo(-x, -(y + dblExtHole / 2 + dblDHole / 2), -0.5)

        ' Finishes the straight left edge at the full lug depth y + dblExtHole, (-2, -11) in the
        ' example.
        objLine.AddLineTo(-x, -(y + dblExtHole))

        ' Steps outward by dblDHole and back up by dblDHole/2, reaching (-4, -10) in the example,
        ' which widens the lug beyond the gap edge.
        objLine.AddArcTo(-(x + dblDHole), -(y + dblExtHole - dblDHole / 2), 0.09)

        ' Climbs the widened side to depth y + dblOpenSpace/4, (-4, -6) in the example; this point
        ' must stay above the previous one for the side to run upward.
        objLine.AddLineTo(-(x + dblDHole), -(y + dblOpenSpace / 4))

        ' Crosses to the mirror point at x + dblDHole; the third argument divides dblDExt by the
        ' full width between the two widened sides, so dblDExt 24 over 4 + 2 * 2 gives 3.
        objLine.AddArcTo(x + dblDHole, -(y + dblOpenSpace / 4), dblDExt / (dblOpenSpace + dblDHole * 2))

        ' From here the right half repeats the left half in reverse order with X negated, so any
        ' change to one side's points must be mirrored here to keep the outline symmetric and
        ' closed.
        objLine.AddLineTo(x + dblDHole, -(y + dblExtHole - dblDHole / 2))

        objLine.AddArcTo((x), -(y + dblExtHole), 0.09)


        objLine.AddLineTo(x, -(y + dblExtHole / 2 + dblDHole / 2))

        objLine.AddArcTo(x, -(y + dblExtHole / 2 - dblDHole / 2), -0.5)

        ' Closes the contour exactly at the start point (x, -y).
        objLine.AddLineTo(x, -y)

        '------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        ' Update runs only after the outline and the operation variable are set, so the solid is
        ' rebuilt from the finished profile; ResetSizeBox then works on the updated shape.
        objShape.Update()
        objShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' Same setup as CreaShaftExt1to9, but the lug sides are set out by twice dblDHole with no
    ''' notch, and the two holes are drawn as separate circle contours in the same profile.
    ''' </summary>
    Public Sub CreaShaftExt10to170(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                    ByVal dblOpenSpace As Double, ByVal dblExtHole As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)

        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        'Prima faccio il body che e' anche convenient
        'Create a shaft
        Dim x As Double
        Dim y As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)
        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()
        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)
        SetShapePosition(objShape, 0, 0, ZPos1)
        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        SetShapePosition(objProf, 0, 0, 0)

        x = dblOpenSpace / 2
        y = dblDInt / 2

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()

        objLine.SetStartPoint(x, -y)

        objLine.AddArcTo(-x, -y, -dblDInt / dblOpenSpace)

        ' Goes straight down the gap edge to the full lug depth y + dblExtHole without any notch.
        objLine.AddLineTo(-x, -(y + dblExtHole))

        ' Steps out by 2 * dblDHole and up by dblDHole/2; with dblOpenSpace 4, dblDInt 10,
        ' dblExtHole 6 and dblDHole 2 this reaches (-6, -10).
        objLine.AddArcTo(-(x + dblDHole * 2), -(y + dblExtHole - dblDHole / 2), 0.09)

        ' The widened side ends at depth y + dblOpenSpace/3, (-6, -6.33) in the example.
        objLine.AddLineTo(-(x + dblDHole * 2), -(y + dblOpenSpace / 3))

        ' The third argument divides dblDExt by the width between the two widened sides,
        ' dblOpenSpace + 4 * dblDHole, which is 12 in the example.
        objLine.AddArcTo(x + dblDHole * 2, -(y + dblOpenSpace / 3), dblDExt / (dblOpenSpace + dblDHole * 4))

        objLine.AddLineTo(x + dblDHole * 2, -(y + dblExtHole - dblDHole / 2))

        objLine.AddArcTo((x), -(y + dblExtHole), 0.09)

        ' Closes the outline at (x, -y); the holes follow as independent contours.
        objLine.AddLineTo(x, -y)

        ' Each hole is a new component in the same profile, added after the closed outline. Its
        ' centre is (-(dblDHole + x), -(dblDInt/2 + dblExtHole/2)), which is (-4, -8) in the
        ' example, halfway down the lug.
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(-(dblDHole + x), -(dblDInt / 2 + dblExtHole / 2))

        ' The radius is dblDHole/2, and the start point set just before equals the centre.
        objLine.AddEllipse(-(dblDHole + x), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)

        ' Mirror hole at +(dblDHole + x), same depth and radius.
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDHole + x, -(dblDInt / 2 + dblExtHole / 2))

        objLine.AddEllipse(dblDHole + x, -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)
        '---------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' The simplest shaft ring: one outline made of the bore arc, two straight lug sides and a
    ''' single arc at lug depth, plus the same two circle holes as CreaShaftExt10to170 at half lug
    ''' depth.
    ''' </summary>
    Public Sub CreaShaftExtUp170(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                    ByVal dblOpenSpace As Double, ByVal dblExtHole As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)

        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        'Prima faccio il body che e' anche convenient
        'Create a shaft
        Dim x As Double
        Dim y As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)
        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()
        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)
        SetShapePosition(objShape, 0, 0, ZPos1)
        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        SetShapePosition(objProf, 0, 0, 0)

        x = dblOpenSpace / 2
        y = dblDInt / 2

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()

        objLine.SetStartPoint(x, -y)

        objLine.AddArcTo(-x, -y, -dblDInt / dblOpenSpace)

        objLine.AddLineTo(-x, -(y + dblExtHole))

        ' This arc joins the two lug sides directly at depth y + dblExtHole; its third argument is
        ' dblDExt / dblOpenSpace, so a zero gap width gives an infinite value.
        objLine.AddArcTo(x, -(y + dblExtHole), dblDExt / dblOpenSpace)

        objLine.AddLineTo(x, -y)


        ' With dblOpenSpace 4, dblDInt 10, dblExtHole 6 and dblDHole 2 the two holes are centred
        ' at (-4, -8) and (4, -8) with radius 1.
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(-(dblDHole + x), -(dblDInt / 2 + dblExtHole / 2))
        objLine.AddEllipse(-(dblDHole + x), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDHole + x, -(dblDInt / 2 + dblExtHole / 2))
        objLine.AddEllipse(dblDHole + x, -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)
        '---------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' Builds a ring whose outline runs along an outer arc, in along slanted shoulders, and along a
    ''' wider inner arc near the bore. Four corners are then rounded with fillets sized from the
    ''' ring width, and two hole circles are added above the bore line.
    ''' </summary>
    Public Sub CreaHole1to170(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                    ByVal dblOpenSpace As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)

        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        Dim x As Double
        Dim y As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        Dim dAppoX As Double
        Dim dAppoY As Double


        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)

        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()

        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)
        ' Set the position of the body
        SetShapePosition(objShape, 0, 0, ZPos1)

        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        SetShapePosition(objProf, 0, 0, 0)

        x = dblOpenSpace / 2
        ' y is the height of the outer circle at half gap width: for dblDExt 20 and dblOpenSpace
        ' 4, x is 2 and y is Sqrt(100 - 4), about 9.80. dblOpenSpace must not exceed dblDExt, or
        ' Math.Sqrt returns NaN and every later point inherits it.
        y = Math.Sqrt(dblDExt / 2 * (dblDExt / 2) - x * x)

        ' The inner arc spans three gap widths in total, with its ends at ±6 in the example.
        dAppoX = dblOpenSpace * 3 / 2
        ' This is the height on the bore circle at distance dblOpenSpace from the axis, lowered by
        ' half a hole. With dblDInt 16 and dblDHole 2 it is Sqrt(64 - 16) - 1, about 5.93.
        ' dblDInt/2 must be at least dblOpenSpace for a real root.
        dAppoY = Math.Sqrt(dblDInt / 2 * (dblDInt / 2) - (dblOpenSpace) * (dblOpenSpace)) - dblDHole / 2

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()

        ' Starts on the outer circle at (-x, -y) and arcs right; the third argument (dblDExt/2 +
        ' y) / dblOpenSpace is (10 + 9.80) / 4, about 4.95, in the example.
        objLine.SetStartPoint(-x, -y)

        objLine.AddArcTo(x, -y, (dblDExt / 2 + y) / dblOpenSpace)

        ' Slanted shoulder inward to a point a third of a gap width in from x and at y / 2.5,
        ' which is (0.67, -3.92) in the example.
        objLine.AddLineTo(x - dblOpenSpace / 3, -y / 2.5)

        ' Then out to the right end of the inner arc, (6, -5.93) in the example.
        objLine.AddLineTo(dAppoX, -dAppoY)

        ' The inner arc runs back to (-6, -5.93); its negative third argument divides dblDInt/2 +
        ' dAppoY by 3 * dblOpenSpace + dblDHole/2.
        objLine.AddArcTo(-dAppoX, -dAppoY, -(dblDInt / 2 + dAppoY) / (dblOpenSpace * 3 + dblDHole / 2))


        ' The left shoulder mirrors the right one, and the last line returns to the start point to
        ' close the outline.
        objLine.AddLineTo(-x + dblOpenSpace / 3, -y / 2.5)

        objLine.AddLineTo(-x, -y)



        '---------------------------
        'Fillet

        Dim dif As Double

        ' Each later If overrides the earlier ones, so the highest threshold that dblDExt exceeds
        ' sets the divisor. For dblDExt 50 and dblDInt 40, the checks for > 20 and > 40 both pass
        ' and dif ends as 10 / 2.8, about 3.57. The tests are strict, so dblDExt exactly 40 still
        ' uses 2.2.
        dif = (dblDExt - dblDInt) / 1.5
        If dblDExt > 20 Then dif = (dblDExt - dblDInt) / 2.2
        If dblDExt > 40 Then dif = (dblDExt - dblDInt) / 2.8
        If dblDExt > 70 Then dif = (dblDExt - dblDInt) / 3.2
        If dblDExt > 90 Then dif = (dblDExt - dblDInt) / 3.8
        If dblDExt > 140 Then dif = (dblDExt - dblDInt) / 4.2
        If dblDExt > 165 Then dif = (dblDExt - dblDInt) / 4.6

        ' The first argument counts positions in the chain built above, so adding or removing a
        ' segment before them changes which corners get rounded; the two middle fillets use 1.2
        ' times dif.
        objLine.AddFilletAt(3, dif)

        objLine.AddFilletAt(5, dif * 1.2)

        objLine.AddFilletAt(7, dif * 1.2)

        objLine.AddFilletAt(9, dif)

        '-------------------------------------

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        ' Holes are centred at ±(x + dblDHole/2) and dblDHole above the bore line -dblDInt/2, so
        ' (±3, -6) for dblOpenSpace 4, dblDInt 16 and dblDHole 2, each with radius dblDHole/2.
        objLine.SetStartPoint(-(x + dblDHole / 2), -dblDInt / 2 + dblDHole)
        objLine.AddEllipse(-(x + dblDHole / 2), -dblDInt / 2 + dblDHole, dblDHole / 2)

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(x + dblDHole / 2, -dblDInt / 2 + dblDHole)
        objLine.AddEllipse(x + dblDHole / 2, (-dblDInt / 2) + (dblDHole), dblDHole / 2)

        '------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()
    End Sub


    ''' <summary>
    ''' Ring segment between an outer and an inner arc joined by straight sides, plus two hole
    ''' circles centred on the bore line beside the gap.
    ''' </summary>
    Public Sub CreaHoleUp170(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                    ByVal dblOpenSpace As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)

        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        Dim y As Double
        Dim x As Double
        Dim y2 As Double
        Dim x2 As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If
        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)

        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()

        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)
        ' Set the position of the body
        SetShapePosition(objShape, 0, 0, ZPos1)

        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        SetShapePosition(objProf, 0, 0, 0)

        x = dblOpenSpace / 2
        ' y and y2 are the plain radii, not Sqrt-derived heights as in CreaHole1to170, so the
        ' corners sit at (±x, -dblDExt/2) and (±x2, -dblDInt/2).
        y = dblDExt / 2

        x2 = dblOpenSpace / 2
        y2 = dblDInt / 2

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()

        objLine.SetStartPoint(x, -y)

        ' The outer arc uses -dblDExt / dblOpenSpace and the inner arc +dblDInt / dblOpenSpace as
        ' third arguments; both need a nonzero gap width.
        objLine.AddArcTo(-x, -y, -dblDExt / dblOpenSpace)

        objLine.AddLineTo(-x2, -y2)

        objLine.AddArcTo(x2, -y2, dblDInt / dblOpenSpace)

        objLine.AddLineTo(x, -y)


        ' Each hole is centred at ±(dblDHole + x2) on the line Y = -dblDInt/2 with radius
        ' dblDHole/2, so (±4, -8) for dblOpenSpace 4, dblDInt 16 and dblDHole 2; the start point
        ' is placed dblDHole below that centre.
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(-(dblDHole + x2), -(dblDInt / 2 + dblDHole))
        objLine.AddEllipse(-(dblDHole + x2), (-dblDInt / 2), (dblDHole / 2))

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDHole + x2, -(dblDInt / 2 + dblDHole))
        objLine.AddEllipse((dblDHole + x2), -(dblDInt / 2), (dblDHole / 2))
        '---------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' Builds a ring whose outline runs from the outer arc down to the bore at the gap edges, then
    ''' around a wide arc through two points at 43 degrees on the bore circle. Two corners get
    ''' fillets of half the ring width, and two hole circles sit on the bore line.
    ''' </summary>
    Public Sub CreaShaftV(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                    ByVal dblOpenSpace As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)

        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        Dim x As Double
        Dim y As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        'Create a shaft
        Dim dRingWidth As Double
        Dim dFil As Double
        Dim x3 As Double
        Dim y3 As Double
        Dim dHoleOffset As Double

        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)

        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()

        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)
        ' Set the position of the body
        SetShapePosition(objShape, 0, 0, ZPos1)
        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        SetShapePosition(objProf, 0, 0, 0)


        x = dblOpenSpace / 2
        ' Evaluated left to right, dblDExt / 2 * dblDExt / 2 equals (dblDExt/2) squared, so y is
        ' the outer circle's height at half gap width; y2 is the same on the bore circle.
        y = Math.Sqrt(dblDExt / 2 * dblDExt / 2 - x * x)

        x2 = dblOpenSpace / 2
        y2 = Math.Sqrt(dblDInt / 2 * dblDInt / 2 - x2 * x2)

        ' Radial width of the ring; it sets both the sideways step at the wide arc and the fillet
        ' radius.
        dRingWidth = (dblDExt - dblDInt) / 2
        x3 = (dblDInt / 2) * 0.8
        ' y3 and dFil are the vertical and horizontal components of the bore radius at 43 degrees:
        ' dblDInt 20 gives y3 = 10 * sin 43°, about 6.82, and dFil = Sqrt(100 - 46.5), about 7.31.
        y3 = (dblDInt / 2) * Math.Sin(43 * (Math.PI / 180))

        dFil = Math.Sqrt(dblDInt / 2 * (dblDInt / 2) - (y3 * y3))

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()

        objLine.SetStartPoint(x, -y)

        objLine.AddArcTo(-x, -y, -dblDExt / dblOpenSpace)

        ' From the outer circle the left side drops straight to the bore circle at the gap edge.
        objLine.AddLineTo(-x2, -y2)

        objLine.AddArcTo(-dFil, -y3, 0.13)

        ' Extends half a ring width past the bore point on the 43 degree line before the wide arc
        ' across to the mirror point.
        objLine.AddLineTo(-dFil - dRingWidth / 2, -y3)

        objLine.AddArcTo(dFil + dRingWidth / 2, -y3, 0.96)

        objLine.AddLineTo(dFil, -y3)

        objLine.AddArcTo(x2, -y2, 0.13)

        objLine.AddLineTo(x, -y)

        ' Rounds two corners of the chain with radius half the ring width, 10 / 2 = 5 for dblDExt
        ' 40 and dblDInt 20; the positions depend on the segment order above.
        objLine.AddFilletAt(5, dRingWidth / 2)
        objLine.AddFilletAt(7, dRingWidth / 2)


        ' For bores above 10 and up to 34 inclusive, the start point is offset by dblDHole / 2.1,
        ' otherwise by a full dblDHole. dblDInt 20 with dblDHole 3 gives about 1.43, while dblDInt
        ' 10 gives 3. The offset only moves the start point; the circle centre stays on Y =
        ' -dblDInt/2.
        If ((dblDInt > 10) And (dblDInt <= 34)) Then
            dHoleOffset = dblDHole / 2.1
        Else
            dHoleOffset = dblDHole
        End If


        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(-(dblDHole + x2), -(dblDInt / 2 + dHoleOffset))
        objLine.AddEllipse(-(dblDHole + x2), -(dblDInt / 2), dblDHole / 2)

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint((dblDHole + x2), -(dblDInt / 2 + dHoleOffset))
        objLine.AddEllipse((dblDHole + x2), -(dblDInt / 2), dblDHole / 2)
        '------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)

        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Counterpart of CreaShaftV: it starts on the bore arc, drops to the outer height, and takes
    ''' its 43 degree points on the outer circle. The step at the wide arc rises inward by half a
    ''' ring width.
    ''' </summary>
    Public Sub CreaHoleV(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                    ByVal dblOpenSpace As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)
        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        Dim x As Double
        Dim y As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        Dim dRingWidth As Double
        Dim dFil As Double
        Dim x3 As Double
        Dim y3 As Double
        Dim dHoleOffset As Double


        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)

        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()

        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)

        SetShapePosition(objShape, 0, 0, ZPos1)
        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        SetShapePosition(objProf, 0, 0, 0)


        x = dblOpenSpace / 2
        y = Math.Sqrt(dblDExt / 2 * dblDExt / 2 - x * x)

        x2 = dblOpenSpace / 2
        y2 = Math.Sqrt(dblDInt / 2 * dblDInt / 2 - x2 * x2)

        dRingWidth = (dblDExt - dblDInt) / 2
        x3 = (dblDInt / 2) * 0.8

        ' y3 and dFil come from the outer radius here: dblDExt 40 gives about 13.64 and 14.63.
        y3 = (dblDExt / 2) * Math.Sin(43 * (Math.PI / 180))
        dFil = Math.Sqrt(dblDExt / 2 * (dblDExt / 2) - (y3 * y3))

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()

        ' The outline starts on the bore at the right gap edge and arcs left with third argument
        ' -dblDInt / dblOpenSpace.
        objLine.SetStartPoint(x2, -y2)

        objLine.AddArcTo(-x2, -y2, -dblDInt / dblOpenSpace)

        ' The left side goes straight down from the bore point to the outer-circle height -y while
        ' staying at x2.
        objLine.AddLineTo(-x2, -y)

        objLine.AddArcTo(-dFil, -y3, 0.13)

        ' Rises by half a ring width from the 43 degree point before the arc across to the right
        ' mirror point.
        objLine.AddLineTo(-dFil, -y3 + (dRingWidth / 2))

        objLine.AddArcTo(dFil, -y3 + (dRingWidth / 2), 1.06)

        objLine.AddLineTo(dFil, -y3)


        objLine.AddArcTo(x, -y, 0.13)

        objLine.AddLineTo(x2, -y2)
        '------------
        objLine.AddFilletAt(5, dRingWidth / 2)

        ' Fillets at chain positions 5 and 7, each with radius half the ring width, as in
        ' CreaShaftV but on this outline's own segments.
        objLine.AddFilletAt(7, dRingWidth / 2)

        ' Same hole-offset rule as CreaShaftV: dblDHole / 2.1 only for bores above 10 and up to
        ' 34.
        If ((dblDInt > 10) And (dblDInt <= 34)) Then
            dHoleOffset = dblDHole / 2.1
        Else
            dHoleOffset = dblDHole
        End If


        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(-(dblDHole + x2), -(dblDInt / 2 + dHoleOffset))
        objLine.AddEllipse(-(dblDHole + x2), -(dblDInt / 2), dblDHole / 2)

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDHole + x2, -(dblDInt / 2 + dHoleOffset))
        objLine.AddEllipse(dblDHole + x2, -(dblDInt / 2), dblDHole / 2)
        '------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()
        '---------------
    End Sub


    ''' <summary>
    ''' Ring with the widened lug of CreaShaftExt10to170 plus raised steps around the outside. From
    ''' the left lug side, the outline reaches a point 17.5 degrees below the negative X axis and
    ''' rises through blocks between 17.5 and 7.5 degrees and between 50 and 60 degrees. It then
    ''' crosses the top and mirrors down the right side before returning through the lug.
    ''' </summary>
    Public Sub CreaShaftK(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                ByVal dblOpenSpace As Double, ByVal dblExtHole As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)


        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object
        Dim x As Double
        Dim y As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        'Create a shaft
        Dim x2, x3, x4, y2, y3, y4, x5, y5, x6, y6 As Double

        Dim y0, x0 As Double

        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)
        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()
        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)

        SetShapePosition(objShape, 0, 0, ZPos1)
        SetShapeAnchorPosition(objShape, 0, 0, 0)
        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)
        'Get the first profile
        objProf = objProfComp.Profile

        SetShapePosition(objProf, 0, 0, 0)
        x0 = dblOpenSpace / 2
        y0 = dblDInt / 2
        ' Each pair places a point at a fixed angle on one of two radii, r1 = y0 +
        ' dblOpenSpace/2.5 and r2 = y0 + dblExtHole; because the points are later passed as (±y,
        ' ±x), the angle is measured from the X axis. With dblDInt 20, dblOpenSpace 5 and
        ' dblExtHole 4, r1 is 12 and r2 is 14, so (-y, -x) is about (-11.44, -3.61).
        x = ((y0) + (dblOpenSpace / 2.5)) * Math.Sin(17.5 * (Math.PI / 180))
        y = (y0 + (dblOpenSpace / 2.5)) * Math.Cos(17.5 * (Math.PI / 180))
        x2 = (y0 + (dblExtHole)) * Math.Sin(17.5 * (Math.PI / 180))
        y2 = (y0 + (dblExtHole)) * Math.Cos(17.5 * (Math.PI / 180))
        x3 = ((y0) + (dblExtHole)) * Math.Sin(7.5 * (Math.PI / 180))
        y3 = ((y0) + (dblExtHole)) * Math.Cos(7.5 * (Math.PI / 180))
        x4 = ((y0) + (dblOpenSpace / 2.5)) * Math.Sin(7.5 * (Math.PI / 180))
        y4 = ((y0) + (dblOpenSpace / 2.5)) * Math.Cos(7.5 * (Math.PI / 180))
        x5 = ((y0) + (dblOpenSpace / 2.5)) * Math.Sin(50 * (Math.PI / 180))
        y5 = ((y0) + (dblOpenSpace / 2.5)) * Math.Cos(50 * (Math.PI / 180))
        x6 = ((y0) + (dblExtHole)) * Math.Sin(50 * (Math.PI / 180))
        y6 = ((y0) + (dblExtHole)) * Math.Cos(50 * (Math.PI / 180))

        Dim x7 As Double
        Dim y7 As Double
        Dim x8 As Double
        Dim y8 As Double

        ' The 60 degree points on r2 and r1 close the upper block that starts at 50 degrees.
        x7 = ((y0) + (dblExtHole)) * Math.Sin(60 * (Math.PI / 180))
        y7 = ((y0) + (dblExtHole)) * Math.Cos(60 * (Math.PI / 180))
        x8 = ((y0) + (dblOpenSpace / 2.5)) * Math.Sin(60 * (Math.PI / 180))
        y8 = ((y0) + (dblOpenSpace / 2.5)) * Math.Cos(60 * (Math.PI / 180))


        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(x0, -y0)
        ' The bore arc and left lug side match CreaShaftExt10to170 point for point.
        objLine.AddArcTo(-x0, -y0, -dblDInt / dblOpenSpace)
        objLine.AddLineTo(-x0, -(y0 + dblExtHole))

        objLine.AddArcTo(-(x0 + dblDHole * 2), -(y0 + dblExtHole - dblDHole / 2), 0.09)
        objLine.AddLineTo(-(x0 + dblDHole * 2), -(y0 + dblOpenSpace / 3))


        ' Leaves the lug and reaches r1 at 17.5 degrees below the negative X axis.
        objLine.AddArcTo(-y, -x, 0.11)

        ' Steps outward to r2, across to 7.5 degrees, and back to r1, forming a raised block
        ' between those angles.
        objLine.AddLineTo(-y2, -x2)
        objLine.AddLineTo(-y3, -x3)
        objLine.AddLineTo(-y4, -x4)

        ' From here Y is positive: the arc reaches 50 degrees above the negative X axis, then a
        ' block goes out to r2 between 50 and 60 degrees.
        objLine.AddArcTo(-y5, x5, 0.13)
        objLine.AddLineTo(-y6, x6)
        objLine.AddLineTo(-y7, x7)
        objLine.AddLineTo(-y8, x8)
        ' Crosses the top to the 60 degree point on the right; the right side repeats the left
        ' steps in reverse order with X negated.
        objLine.AddArcTo(y8, x8, 0.15)

        objLine.AddLineTo(y7, x7)
        objLine.AddLineTo(y6, x6)
        objLine.AddLineTo(y5, x5)
        objLine.AddArcTo(y4, -x4, 0.11)
        objLine.AddLineTo(y3, -x3)

        objLine.AddLineTo(y2, -x2)
        ' Back on r1 at 17.5 degrees below the positive X axis; the next arc re-enters the right
        ' lug side at depth y0 + dblOpenSpace/3.
        objLine.AddLineTo(y, -x)
        '---------------------

        objLine.AddArcTo(x0 + dblDHole * 2, -(y0 + dblOpenSpace / 3), 0.11)

        objLine.AddLineTo(x0 + dblDHole * 2, -(y0 + dblExtHole - dblDHole / 2))

        objLine.AddArcTo(x0, -(y0 + dblExtHole), 0.09)

        ' Closes at (x0, -y0); the holes follow with the same placement as in CreaShaftExt10to170.
        objLine.AddLineTo(x0, -y0)
        '---------------------------
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(-(dblDHole + x0), -(dblDInt / 2 + dblExtHole / 2))
        objLine.AddEllipse(-(dblDHole + x0), -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDHole + x0, -(dblDInt / 2 + dblExtHole / 2))
        objLine.AddEllipse(dblDHole + x0, -(dblDInt / 2 + dblExtHole / 2), dblDHole / 2)

        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' Ring with an outer arc and slanted shoulders like CreaHole1to170, but the inner edge carries
    ''' blocks reaching 2 * dFil inward between 14 and 1 degrees and between 52 and 67 degrees on
    ''' each side. Four corners are filleted and two hole circles are added above the bore line.
    ''' </summary>
    Public Sub CreaHoleK(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDInt As Double, ByVal dblTh As Double, _
                    ByVal dblOpenSpace As Double, ByVal dblDHole As Double, ByVal iDirection As Integer)

        Dim objComp As Object
        Dim objShape As Object
        Dim objProfComp As Object
        Dim objProf As Object
        Dim objLine As Object
        Dim objBody As Object

        Dim x As Double
        Dim y As Double
        Dim ZPos1 As Double

        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblTh
        End If

        Dim dAppoX As Double
        Dim dAppoY As Double
        Dim dAppoX1 As Double
        Dim dAppoY1 As Double
        Dim dAppoX2 As Double
        Dim dAppoY2 As Double
        Dim dAppoX3 As Double
        Dim dAppoY3 As Double
        Dim dAppoX4 As Double
        Dim dAppoY4 As Double
        Dim dAppoX5 As Double
        Dim dAppoY5 As Double
        Dim dAppoX6 As Double
        Dim dAppoY6 As Double
        Dim dAppoX7 As Double
        Dim dAppoY7 As Double
        Dim dAppoX8 As Double
        Dim dAppoY8 As Double
        Dim dFil As Double

        objComp = parent.Components(EyeShapeComponentTypes.eProfileComponent).Item(1)
        objShape = objComp.Shapes(EyeShapeTypes.eyeBody).Add()
        InitializeSizebox(objShape, dblDExt / 2, dblDExt / 2, dblTh)
        SetShapePosition(objShape, 0, 0, ZPos1)

        SetShapeAnchorPosition(objShape, 0, 0, 0)

        objShape.Name = "Body"

        'Get the body component and add a profile to it
        objProfComp = objShape.Components(EyeShapeComponentTypes.eyeProfile).Item(1)

        'Get the first profile
        objProf = objProfComp.Profile
        SetShapePosition(objProf, 0, 0, 0)

        x = dblOpenSpace / 2
        y = Math.Sqrt(dblDExt / 2 * (dblDExt / 2) - x * x)

        dAppoX = dblOpenSpace * 3 / 2
        ' This is the bore-circle height at X = dAppoX, lowered by half a hole, so dblDInt/2 must
        ' be at least 1.5 * dblOpenSpace for a real root. With dblDInt 20, dblOpenSpace 4 and
        ' dblDHole 2 it is Sqrt(100 - 36) - 1 = 7.
        dAppoY = Math.Sqrt(dblDInt / 2 * (dblDInt / 2) - (dAppoX) * (dAppoX)) - dblDHole / 2
        ' Same cascade as CreaHole1to170, where the highest exceeded threshold wins: dblDExt 30
        ' and dblDInt 20 give 10 / 2.2, about 4.55. Here dFil also sets the inner radius of the
        ' blocks, dblDInt/2 - 2 * dFil, about 0.91 in that example, which drops to zero or below
        ' once dFil reaches dblDInt/4.
        dFil = (dblDExt - dblDInt) / 1.5
        If dblDExt > 20 Then dFil = (dblDExt - dblDInt) / 2.2
        If dblDExt > 40 Then dFil = (dblDExt - dblDInt) / 2.8
        If dblDExt > 70 Then dFil = (dblDExt - dblDInt) / 3.2
        If dblDExt > 90 Then dFil = (dblDExt - dblDInt) / 3.8
        If dblDExt > 140 Then dFil = (dblDExt - dblDInt) / 4.2
        If dblDExt > 165 Then dFil = (dblDExt - dblDInt) / 4.6

        ' Pairs of points on the bore radius and on dblDInt/2 - 2 * dFil at 14, 1, 52 and 67
        ' degrees from the X axis; with dblDInt 20 the 14 degree bore point is about (9.70, 2.42).
        dAppoY1 = (dblDInt / 2) * Math.Sin(14 * (Math.PI / 180))
        dAppoX1 = (dblDInt / 2) * Math.Cos(14 * (Math.PI / 180))

        dAppoY2 = (dblDInt / 2 - dFil * 2) * Math.Sin(14 * (Math.PI / 180))
        dAppoX2 = (dblDInt / 2 - dFil * 2) * Math.Cos(14 * (Math.PI / 180))

        dAppoY3 = (dblDInt / 2 - dFil * 2) * Math.Sin(1 * (Math.PI / 180))
        dAppoX3 = (dblDInt / 2 - dFil * 2) * Math.Cos(1 * (Math.PI / 180))
        dAppoY4 = (dblDInt / 2) * Math.Sin(1 * (Math.PI / 180))
        dAppoX4 = (dblDInt / 2) * Math.Cos(1 * (Math.PI / 180))

        dAppoY5 = (dblDInt / 2) * Math.Sin(52 * (Math.PI / 180))
        dAppoX5 = (dblDInt / 2) * Math.Cos(52 * (Math.PI / 180))
        dAppoY6 = (dblDInt / 2 - dFil * 2) * Math.Sin(52 * (Math.PI / 180))
        dAppoX6 = (dblDInt / 2 - dFil * 2) * Math.Cos(52 * (Math.PI / 180))


        dAppoY7 = (dblDInt / 2 - dFil * 2) * Math.Sin(67 * (Math.PI / 180))
        dAppoX7 = (dblDInt / 2 - dFil * 2) * Math.Cos(67 * (Math.PI / 180))
        dAppoY8 = (dblDInt / 2) * Math.Sin(67 * (Math.PI / 180))
        dAppoX8 = (dblDInt / 2) * Math.Cos(67 * (Math.PI / 180))

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(-x, -y)

        ' Outer arc as in CreaHole1to170; the shoulder point differs, lying dblOpenSpace / 3.5 in
        ' from x and at a third of y.
        objLine.AddArcTo(x, -y, (dblDExt / 2 + y) / dblOpenSpace)

        objLine.AddLineTo(x - dblOpenSpace / 3.5, -y / 3)

        objLine.AddLineTo(dAppoX, -dAppoY)

        ' Arcs along the bore to 14 degrees below the positive X axis, then forms an inward block
        ' between 14 and 1 degrees; the next point switches to 1 degree above the axis.
        objLine.AddArcTo(dAppoX1, -dAppoY1, -0.1)

        objLine.AddLineTo(dAppoX2, -dAppoY2)

        objLine.AddLineTo(dAppoX3, -dAppoY3)

        objLine.AddLineTo(dAppoX4, dAppoY4)

        ' Bore arc up to 52 degrees, then an inward block between 52 and 67 degrees.
        objLine.AddArcTo(dAppoX5, dAppoY5, -0.1)

        objLine.AddLineTo(dAppoX6, dAppoY6)
        objLine.AddLineTo(dAppoX7, dAppoY7)
        objLine.AddLineTo(dAppoX8, dAppoY8)



        ' Crosses the top to the mirrored 67 degree point; the left side repeats the right in
        ' reverse with X negated, ending at the left shoulder and the start point.
        objLine.AddArcTo(-dAppoX8, dAppoY8, -0.1)
        objLine.AddLineTo(-dAppoX7, dAppoY7)
        objLine.AddLineTo(-dAppoX6, dAppoY6)
        objLine.AddLineTo(-dAppoX5, dAppoY5)
        objLine.AddArcTo(-dAppoX4, dAppoY4, -0.1)

        objLine.AddLineTo(-dAppoX3, -dAppoY3)
        objLine.AddLineTo(-dAppoX2, -dAppoY2)

        objLine.AddLineTo(-dAppoX1, -dAppoY1)

        objLine.AddArcTo(-dAppoX, -dAppoY, -0.1)

        objLine.AddLineTo(-x + dblOpenSpace / 3.5, -y / 3)

        '-----------------------
        objLine.AddLineTo(-x, -y)
        '---------------------------
        'Fillet

        objLine.AddFilletAt(3, dFil)

        ' Together with the call above, rounds chain positions 3, 5, 23 and 25 with radius dFil;
        ' inserting a segment before any of them moves the fillet to another corner.
        objLine.AddFilletAt(5, dFil)

        objLine.AddFilletAt(23, dFil)

        objLine.AddFilletAt(25, dFil)

        '----------------------
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        ' Holes are centred at ±(x + dblDHole), dblDHole above the bore line, with radius
        ' dblDHole/2, so (±4, -8) for dblOpenSpace 4, dblDInt 20 and dblDHole 2.
        objLine.SetStartPoint(-(x + dblDHole), -dblDInt / 2 + dblDHole)
        objLine.AddEllipse(-(x + dblDHole), -dblDInt / 2 + dblDHole, dblDHole / 2)

        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(x + dblDHole, -dblDInt / 2 + dblDHole)
        objLine.AddEllipse(x + dblDHole, -dblDInt / 2 + dblDHole, dblDHole / 2)

        '------------------------
        'Set the thickness
        objBody = objShape.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objShape.Update()
        objShape.ResetSizeBox()
        '---------------

    End Sub


    ''' <summary>
    ''' Turns an existing shape into a rectangular section at radius dblDiam/2, spanning dblAlt
    ''' inward and 3 * dblAlt outward of that radius and dblLarg in the second coordinate. The body
    ''' is then set to a union operation and the same object is returned.
    ''' </summary>
    Public Function CreateHShaftSimple(ByVal objHole As Object, ByVal dblDiam As Double, ByVal dblLarg As Double, _
                                       ByVal dblAlt As Double, ByVal iDirection As Integer) As Object

        ' Only iDirection 1 gives 0; here the offset of -dblLarg is applied to the profile, not to
        ' the shape.
        Dim ZPos1 As Double
        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblLarg
        End If

        InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)
        ' Str puts a leading space before positive numbers, so dblDiam 10 gives the name "HSeeger
        ' 10".
        objHole.Name = "HSeeger" & Str(dblDiam)

        ' objHole must already carry a profile component and an operation component, and the first
        ' of each is used.
        Dim objProfComp As Object = objHole.Components(EyeShapeComponentTypes.eyeProfile).Item(1)
        Dim objProf As Object = objProfComp.Profile
        Dim objLine As Object

        ' The loop bound is read once at entry and each pass removes the current first contour, so
        ' the original count of passes empties the profile; the Count check skips the loop when
        ' the profile is already empty.
        If objProf.Components(EyeShapeComponentTypes.eyeComponent).Count > 0 Then
            Dim X As Integer
            For X = 1 To objProf.Components(EyeShapeComponentTypes.eyeComponent).Count
                objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Item(1)
                objProf.Components(EyeShapeComponentTypes.eyeComponent).Remove(objLine)
            Next
        End If

        SetShapePosition(objProf, 0, 0, ZPos1)
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        ' Starts and ends at (dblDiam/2, dblLarg). With dblDiam 20, dblAlt 1 and dblLarg 2, the
        ' corners are (9, 2), (9, 0), (13, 0) and (13, 2), with extra vertices at X 10 on both
        ' long edges.
        objLine.SetStartPoint(dblDiam / 2, dblLarg)
        objLine.AddLineTo(dblDiam / 2 - dblAlt, dblLarg)
        objLine.AddLineTo(dblDiam / 2 - dblAlt, 0)
        objLine.AddLineTo(dblDiam / 2, 0)
        objLine.AddLineTo(dblDiam / 2 + dblAlt * 3, 0)
        objLine.AddLineTo(dblDiam / 2 + dblAlt * 3, dblLarg)
        objLine.AddLineTo(dblDiam / 2, dblLarg)

        '' Set the size of the body
        Dim objBody As Object = objHole.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        ' Unlike the Crea* routines, these functions also set the operation type to union before
        ' Update.
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationType) = EyeShapeOperationTypes.eyeOperationUnion
        objHole.Update()
        objHole.ResetSizeBox()

        ' Returns the same object that was passed in, now rebuilt.
        Return (objHole)
    End Function


    ''' <summary>
    ''' Like CreateHShaftSimple, but the top edge of the section is raised by dblChamf and joined to
    ''' the inner side by a slanted edge; the contour also runs the other way round, starting at
    ''' (dblDiam/2, 0).
    ''' </summary>
    Public Function CreateHShaftChamfered(ByVal objHole As Object, ByVal dblDiam As Double, ByVal dblLarg As Double, _
                                          ByVal dblAlt As Double, ByVal dblAngChamf As Double, ByVal iDirection As Integer) As Object

        Dim ZPos1 As Double
        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblLarg
        End If
        InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)
        objHole.Name = "HSeeger" & Str(dblDiam)

        Dim dblChamf As Double
        Dim objProfComp As Object = objHole.Components(EyeShapeComponentTypes.eyeProfile).Item(1)
        Dim objProf As Object = objProfComp.Profile
        Dim objLine As Object

        If objProf.Components(EyeShapeComponentTypes.eyeComponent).Count > 0 Then
            Dim X As Integer
            For X = 1 To objProf.Components(EyeShapeComponentTypes.eyeComponent).Count
                objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Item(1)
                objProf.Components(EyeShapeComponentTypes.eyeComponent).Remove(objLine)
            Next
        End If

        ' dblChamf stays at its default 0 when dblAngChamf is 0 or negative, which gives a plain
        ' rectangle. Otherwise it is dblAlt / tan(angle): dblAlt 1 gives 1 at 45 degrees and about
        ' 1.73 at 30 degrees, and it grows without bound as the angle nears 0.
        If dblAngChamf > 0 Then dblChamf = dblAlt / Math.Tan(Math.PI / 180 * dblAngChamf)

        SetShapePosition(objProf, 0, 0, ZPos1)
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDiam / 2, 0)
        objLine.AddLineTo(dblDiam / 2 - dblAlt, 0)
        objLine.AddLineTo(dblDiam / 2 - dblAlt, dblLarg)

        ' The slanted edge runs from the inner corner (dblDiam/2 - dblAlt, dblLarg) up to
        ' (dblDiam/2, dblLarg + dblChamf); with dblDiam 20, dblAlt 1, dblLarg 2 and 45 degrees,
        ' that is (9, 2) to (10, 3).
        objLine.AddLineTo(dblDiam / 2, dblLarg + dblChamf)

        objLine.AddLineTo(dblDiam / 2 + dblAlt * 3, dblLarg + dblChamf)

        objLine.AddLineTo(dblDiam / 2 + dblAlt * 3, 0)

        objLine.AddLineTo(dblDiam / 2, 0)

        '' Set the size of the body
        Dim objBody As Object = objHole.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationType) = EyeShapeOperationTypes.eyeOperationUnion

        objHole.Update()
        objHole.ResetSizeBox()

        Return (objHole)
    End Function
    ''' <summary>
    ''' Mirror of CreateHShaftSimple in the radial direction: the section reaches dblAlt outward and
    ''' 3 * dblAlt inward of dblDiam/2, with the same naming, clearing, union step and return.
    ''' </summary>
    Public Function CreateHHoleSimple(ByVal objHole As Object, ByVal dblDiam As Double, ByVal dblLarg As Double, _
                                      ByVal dblAlt As Double, ByVal iDirection As Integer) As Object
        Dim ZPos1 As Double
        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblLarg
        End If

        InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)
        objHole.Name = "HSeeger" & Str(dblDiam)

        Dim objProfComp As Object = objHole.Components(EyeShapeComponentTypes.eyeProfile).Item(1)
        Dim objProf As Object = objProfComp.Profile
        Dim objLine As Object
        If objProf.Components(EyeShapeComponentTypes.eyeComponent).Count > 0 Then
            Dim X As Integer
            For X = 1 To objProf.Components(EyeShapeComponentTypes.eyeComponent).Count
                objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Item(1)
                objProf.Components(EyeShapeComponentTypes.eyeComponent).Remove(objLine)
            Next
        End If

        SetShapePosition(objProf, 0, 0, ZPos1)
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDiam / 2, dblLarg)
        ' With dblDiam 20, dblAlt 1 and dblLarg 2, the corners are (11, 2), (11, 0), (7, 0) and
        ' (7, 2).
        objLine.AddLineTo(dblDiam / 2 + dblAlt, dblLarg)
        objLine.AddLineTo(dblDiam / 2 + dblAlt, 0)
        objLine.AddLineTo(dblDiam / 2, 0)
        objLine.AddLineTo(dblDiam / 2 - dblAlt * 3, 0)
        objLine.AddLineTo(dblDiam / 2 - dblAlt * 3, dblLarg)
        objLine.AddLineTo(dblDiam / 2, dblLarg)

        '' Set the size of the body
        Dim objBody As Object = objHole.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationType) = EyeShapeOperationTypes.eyeOperationUnion

        objHole.Update()
        objHole.ResetSizeBox()

        Return (objHole)
    End Function


    ''' <summary>
    ''' Chamfered form of CreateHHoleSimple: the slant joins the outer corner (dblDiam/2 + dblAlt,
    ''' dblLarg) to (dblDiam/2, dblLarg + dblChamf), and the inner side extends 3 * dblAlt inside
    ''' the radius.
    ''' </summary>
    Public Function CreateHHoleChamfered(ByVal objHole As Object, ByVal dblDiam As Double, ByVal dblLarg As Double, _
                                         ByVal dblAlt As Double, ByVal dblAngChamf As Double, ByVal iDirection As Integer) As Object

        Dim ZPos1 As Double
        If iDirection = 1 Then
            ZPos1 = 0
        Else
            ZPos1 = -dblLarg
        End If

        InitializeSizebox(objHole, dblDiam / 2, dblDiam / 2, dblLarg)
        objHole.Name = "HSeeger" & Str(dblDiam)

        Dim dblChamf As Double
        Dim objProfComp As Object = objHole.Components(EyeShapeComponentTypes.eyeProfile).Item(1)
        Dim objProf As Object = objProfComp.Profile
        Dim objLine As Object
        If objProf.Components(EyeShapeComponentTypes.eyeComponent).Count > 0 Then
            Dim X As Integer
            For X = 1 To objProf.Components(EyeShapeComponentTypes.eyeComponent).Count
                objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Item(1)
                objProf.Components(EyeShapeComponentTypes.eyeComponent).Remove(objLine)
            Next
        End If

        ' Same chamfer rule as CreateHShaftChamfered: the value stays 0 unless the angle is
        ' positive.
        If dblAngChamf > 0 Then dblChamf = dblAlt / Math.Tan(Math.PI / 180 * dblAngChamf)

        SetShapePosition(objProf, 0, 0, ZPos1)
        objLine = objProf.Components(EyeShapeComponentTypes.eyeComponent).Add()
        objLine.SetStartPoint(dblDiam / 2, 0)
        objLine.AddLineTo(dblDiam / 2 + dblAlt, 0)
        objLine.AddLineTo(dblDiam / 2 + dblAlt, dblLarg)

        ' With dblDiam 20, dblAlt 1, dblLarg 2 and 30 degrees, the slant runs from (11, 2) to (10,
        ' 3.73).
        objLine.AddLineTo(dblDiam / 2, dblLarg + dblChamf)

        objLine.AddLineTo(dblDiam / 2 - dblAlt * 3, dblLarg + dblChamf)

        objLine.AddLineTo(dblDiam / 2 - dblAlt * 3, 0)

        objLine.AddLineTo(dblDiam / 2, 0)

        '' Set the size of the body
        Dim objBody As Object = objHole.Components(EyeShapeComponentTypes.eyeOperation).Item(1)
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationOffset).value = EyeActivatedEditHandles.eyeHandleDragOnCursor
        objBody.Variable(EyeSolidComponentVariables.eyesolOperationType) = EyeShapeOperationTypes.eyeOperationUnion

        objHole.Update()
        objHole.ResetSizeBox()

        Return (objHole)
    End Function

End Module
