' Builds washer solids in an IronCAD part through COM. Each routine takes the first history
' component of `parent`, adds one shape to it, sizes and places that shape at the origin, draws
' closed profile paths, and finishes with `Update` and `ResetSizeBox`. One routine revolves a
' chamfered cross-section into a ring. Another extrudes a circle together with a centred square
' loop. A private routine sweeps a rectangle along a straight path and marks the result as a
' subtraction, cutting into the solid the parent already holds.
Imports IRONCADCOMINTEROP
Imports DrawingObjects
Imports ICADAppType
Imports ICAOCommon

Partial Module GeometryUtils


    ''' <summary>
    ''' Adds a sweep shape named "Recess" to the parent's history. Its rectangular profile, dCut
    ''' wide, is pushed along a short straight path and set to subtract material.
    ''' </summary>
    Private Sub creaTaglioRosetta(ByVal parent As Object, ByVal dblDiamExt As Double, ByVal dblDiamInt As Double, ByVal dblSpess As Double, ByVal dCut As Double)


        Dim recess As Object
        Dim shRecess As Object
        Dim profileRecess As Object
        Dim pathRecess As Object
        Dim sweepRecess As Object
        Dim shape As Object
        Dim temp As Object
        Dim oPosSh As New ICAOCommon.ICPosition

        ' The cut width is 1.1 times the diameter difference. For example, 20 and 10 give 5 × 2.2
        ' = 11, which is wider than the 5-unit ring.
        Dim dblWidth As Double = ((dblDiamExt - dblDiamInt) / 2) * 2.2

        Dim oDimInt As Double = dCut 'base dimension
        '1 - crea l'intaglio nella rosetta
        recess = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        shRecess = recess.Shapes(IronCADCOMInterop.EyeShapeTypes.triGeneralSweepShape).Add
        Utils.InitializeSizebox(shRecess, dblWidth, dblWidth, dblSpess)
        Utils.SetShapePosition(shRecess, 0, 0, 0)

        Utils.SetShapeAnchorPosition(shRecess, 0, 0, 0)

        shRecess.Name = "Recess"
        profileRecess = shRecess.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        shape = profileRecess.Profile
        ' The offset is -(dInt/2 - dInt/4) = -dInt/4. For example, an inner diameter of 10 puts
        ' the profile origin at x = -2.5.
        Utils.SetShapePosition(shape, -(dblDiamInt / 2 - dblDiamInt / 4), 0, 0)
        pathRecess = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ' The closed rectangle starts on its x = 0 edge and runs from x = 0 to x = -dblWidth and
        ' from y = -dCut/2 to y = dCut/2. It ends back at the start point.
        pathRecess.SetStartPoint(0, 0)
        pathRecess.AddLineTo(0, oDimInt / 2)
        pathRecess.AddLineTo(-dblWidth, oDimInt / 2)
        pathRecess.AddLineTo(-dblWidth, -oDimInt / 2)
        pathRecess.AddLineTo(0, -oDimInt / 2)
        pathRecess.AddLineTo(0, 0)

        'creation PathSweep shape
        sweepRecess = shRecess.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPathSweep).Item(1)
        shape = sweepRecess.Profile
        Utils.SetShapePosition(shape, 0, 0, 0)
        ' The sweep profile gets a position at the origin plus a rotation with X component 1 and
        ' angle 60, which `SetShapePosition` applies. The object is then released.
        oPosSh.Shape = shape
        oPosSh.PosX = 0
        oPosSh.PosY = 0
        oPosSh.PosZ = 0
        oPosSh.RotX = 1
        oPosSh.RotY = 0
        oPosSh.RotZ = 0
        oPosSh.RotAngle = 60
        oPosSh.SetShapePosition()
        oPosSh = Nothing
        pathRecess = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        pathRecess.SetStartPoint(0, 0)
        ' The path length is 2.2 times the thickness, so it exceeds dblSpess. For example, a
        ' thickness of 2 gives a path of 4.4.
        pathRecess.AddLineTo(0, dblSpess * 2.2)

        temp = shRecess.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        temp.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        ' Because the operation is a subtraction, the swept volume is removed from the parent's
        ' solid rather than added to it.
        temp.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triOperationType).value = IronCADCOMInterop.EyeShapeOperationTypes.triSubtract
        shRecess.Update()
        shRecess.ResetSizeBox()


    End Sub

    '#################################################################################################
    'Creazione di una rosetta bisellata
    Public Sub CreaRosettaBisellata(ByVal parent As Object, ByVal dblDiamExt As Double, ByVal dblDiamInt As Double, ByVal dblSpess As Double, ByVal dblSmusso As Double)
        '--------------------------------------------------------------------------------
        Dim history As Object
        Dim shBody As Object
        Dim profileBody As Object
        Dim pathBody As Object
        Dim sweepBody As Object
        Dim profile As Object

        '---------------------------------------------
        Dim dblRingWidth As Double
        ' Ring width, so dblDiamInt / 2 + dblRingWidth is the outer radius, e.g. (20 - 10) / 2 = 5, giving
        ' 10.
        dblRingWidth = (dblDiamExt - dblDiamInt) / 2

        'crea la parte principale della rosetta
        history = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        ' A turn shape revolves the profile drawn below, so the path is only the half
        ' cross-section between the inner and outer radius.
        shBody = history.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        Utils.InitializeSizebox(shBody, dblDiamExt / 2, dblDiamExt / 2, dblSpess)
        Utils.SetShapeAnchorPosition(shBody, 0, 0, 0)
        Utils.SetShapePosition(shBody, 0, 0, 0)
        shBody.Name = "Body"
        profileBody = shBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        profile = profileBody.Profile
        Utils.SetShapePosition(profile, 0, 0, 0)

        pathBody = profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add

        ' For example, 20, 10, 2 and 0.5 give the points (5,0), (10,0), (10,1.5), (9.5,2), (5,2)
        ' and back to (5,0).
        pathBody.SetStartPoint(dblDiamInt / 2, 0)
        pathBody.AddLineTo(dblDiamInt / 2 + dblRingWidth, 0)
        ' The chamfer takes dblSmusso off both the height and the radius. Above dblSpess or dblRingWidth,
        ' these edges cross.
        pathBody.AddLineTo(dblDiamInt / 2 + dblRingWidth, dblSpess - dblSmusso)
        pathBody.AddLineTo(dblDiamInt / 2 + dblRingWidth - dblSmusso, dblSpess)
        pathBody.AddLineTo(dblDiamInt / 2, dblSpess)
        pathBody.AddLineTo(dblDiamInt / 2, 0)

        sweepBody = shBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        sweepBody.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ' The surface finish on the parent is reset before the body is regenerated by `Update`.
        Utils.ResetSurfaceFinish(parent)

        shBody.Update()
        shBody.ResetSizeBox()
    End Sub

    Public Sub CreaRosettaForoQuadro(ByVal parent As Object, ByVal dblDiamExt As Double, ByVal dblLato As Double, ByVal dblSpess As Double)
        '--------------------------------------------------------------------------------
        Dim shBody As Object
        Dim profileBody As Object
        Dim pathBody As Object
        Dim sweepBody As Object
        Dim profileBodyGeo As Object

        '------------------------------------------------------------

        'crea la parte principale della rosetta
        shBody = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        shBody = shBody.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
        Utils.InitializeSizebox(shBody, dblDiamExt / 2, dblDiamExt / 2, dblSpess)
        Utils.SetShapePosition(shBody, 0, 0, 0)
        Utils.SetShapeAnchorPosition(shBody, 0, 0, 0)
        shBody.Name = "Body"
        profileBody = shBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)

        profileBodyGeo = profileBody.Profile
        Utils.SetShapePosition(profileBodyGeo, 0, 0, 0)

        pathBody = profileBodyGeo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add

        pathBody.SetStartPoint(0, 0)
        ' The first closed path is a full circle with the outer radius, centred on the profile
        ' origin.
        pathBody.AddEllipse(0, 0, dblDiamExt / 2)

        ' The second path is a separate closed square of side dblLato, in the same profile. It
        ' lies inside the circle only while its half-diagonal, dblLato × 0.707, is below
        ' dblDiamExt / 2. For example, a side of 8 gives 5.66, which is less than 10 for a
        ' diameter of 20.
        pathBody = profileBodyGeo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        pathBody.SetStartPoint(-(dblLato / 2), dblLato / 2)
        pathBody.AddLineTo(dblLato / 2, dblLato / 2)
        pathBody.AddLineTo(dblLato / 2, -(dblLato / 2))
        pathBody.AddLineTo(-(dblLato / 2), -(dblLato / 2))
        pathBody.AddLineTo(-(dblLato / 2), dblLato / 2)

        sweepBody = shBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        sweepBody.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        ' As in the chamfered washer, the finish is reset on the parent before `Update` and
        ' `ResetSizeBox`.
        Utils.ResetSurfaceFinish(parent)

        shBody.Update()
        shBody.ResetSizeBox()
    End Sub

End Module
