' Builds three solid features of a fastener in the parent part's history: a triangular fin under
' the head, a filleted square neck under the head, and a countersunk head. Each routine takes the
' first history component, adds an extrude or turn shape, sizes and anchors it, names it, and
' positions its profile. It then draws a closed path, sets the sweep to show no edit handles, and
' calls Update followed by ResetSizeBox.
Imports System.Math

Partial Friend Module GeometryUtils
    Public Sub CreaNasello(ByVal parent As Object, ByVal dblV1 As Double, ByVal dblV2 As Double, ByVal dblDiamGambo As Double)
        Dim history As Object, profile As Object, profiles As Object, shape As Object
        Dim ICPosition As New ICAOCommon.ICPosition

        'nasello della testa
        Dim dblDiam As Double = dblV2 * Cos(30 * Math.PI / 180) / Sin(30 * Math.PI / 180)

        history = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        shape = history.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
        InitializeSizebox(shape, dblV2, dblDiam, dblV1)

        'Ancoro la forma (Impugnatura ed a svasamento)
        SetShapeAnchorPosition(shape, 0, 0, dblV1 / 2)

        SetShapePosition(shape, 0, 0, 0)
        'posiziono la forma
        ICPosition.Shape = shape
        ICPosition.PosX = 0
        'la test della vite scende di 0.5 rispetto alla sua sezione
        ICPosition.PosY = dblDiamGambo / 2 - ConvertFromUnitToUnit(parent.page, 0.5, ICAOCommon.UnitUtils.ICUnit.ic_MMMillimeters, ICAOCommon.UnitUtils.ICUnit.ic_INCHInches)
        ICPosition.PosZ = 0
        ICPosition.RotX = 0
        ICPosition.RotY = 1
        ICPosition.RotZ = 0
        ICPosition.RotAngle = 90
        ICPosition.SetShapePosition()
        ICPosition = Nothing

        shape.Name = "Fin"
        profile = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        profiles = profile.Profile
        SetShapePosition(profiles, 0, 0, dblV1 / 2)
        Dim triSweep As Object = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        triSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        ' Extruding V1/2 up and V1/2 down gives total thickness V1 centred on the profile plane,
        ' which was moved to V1/2 to match the anchor.
        triSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triExtrudeDistUp).Value = dblV1 / 2
        triSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triExtrudeDistDown).Value = dblV1 / 2

        Dim path As Object = profiles.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        path.SetStartPoint(0, 0)
        ' The vertical edge is V2 plus the same 0.5 mm used in the PosY offset.
        path.AddLineTo(0, dblV2 + ConvertFromUnitToUnit(parent.page, 0.5, ICAOCommon.UnitUtils.ICUnit.ic_MMMillimeters, ICAOCommon.UnitUtils.ICUnit.ic_INCHInches))
        path.AddLineTo(dblDiam, 0)
        path.AddLineTo(0, 0)

        shape.Update()
        shape.ResetSizeBox()
    End Sub
    Public Sub CreaQuadroSottotesta(ByVal parent As Object, ByVal dblLato As Double, ByVal dblALt As Double)
        ' Corner radius is one eighth of the side; a side of 8 gives radius 1.
        Dim dblFilletRadius As Double = dblLato / 8
        'quadro sottotesta
        Dim history As Object, profile As Object, profiles As Object, shape As Object
        history = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        shape = history.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
        InitializeSizebox(shape, dblLato / 2, dblLato / 2, dblALt)
        SetShapePosition(shape, 0, 0, 0)
        SetShapeAnchorPosition(shape, 0, 0, dblALt)
        shape.Name = "Square"
        profile = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        profiles = profile.Profile
        SetShapePosition(profiles, 0, 0, 0)
        Dim path As Object = profiles.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add

        path.SetStartPoint(-dblLato / 2, -dblLato / 2)
        path.AddLineTo(-dblLato / 2, dblLato / 2)
        path.AddLineTo(dblLato / 2, dblLato / 2)
        path.AddLineTo(dblLato / 2, -dblLato / 2)
        path.AddLineTo(-dblLato / 2, -dblLato / 2)

        ' Four fillets of radius dblLato/8 are added at path indices 1, 3, 5 and 7 of the closed
        ' square drawn above.
        path.AddFilletAt(1, dblFilletRadius)
        path.AddFilletAt(3, dblFilletRadius)
        path.AddFilletAt(5, dblFilletRadius)
        path.AddFilletAt(7, dblFilletRadius)

        Dim triSweep As Object = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        triSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        shape.Update()
        shape.ResetSizeBox()
        ' Called after the square solid is updated, with the height negated.
        ReshapeTestaQuadra(parent, dblLato, -dblALt, True)
    End Sub
    Public Sub CreaTestaSvasata(ByVal parent As Object, ByVal dblDiamMax As Double, ByVal dblALt As Double, ByVal dblDiamMin As Double, ByVal dblAngle As Double)
        'testa svasata
        Dim dblPrc As Double = dblDiamMax / 2 - dblDiamMin / 2
        Dim dblAHt As Double
        ' Cone height is the radial step times cot(dblAngle/2); with DiamMax 16, DiamMin 8 and
        ' angle 90 the step is 4 and the height is 4. An angle of 0 divides by Sin 0 and gives
        ' infinity for a positive step, which the next line clamps.
        dblAHt = dblPrc * Cos(PI / 180 * dblAngle / 2) / Sin(PI / 180 * dblAngle / 2)

        ' When clamped, the straight band from dblAHt to dblALt has zero length and the slope is
        ' steeper than dblAngle.
        If dblAHt > dblALt Then dblAHt = dblALt
        Dim history As Object, profile As Object, profiles As Object, shape As Object
        history = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        shape = history.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(shape, dblDiamMax, dblDiamMin, dblALt)
        SetShapeAnchorPosition(shape, dblDiamMax / 2, dblDiamMax / 2, dblALt)
        SetShapePosition(shape, 0, 0, 0)
        shape.Name = "Head"
        profile = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        profiles = profile.Profile
        SetShapePosition(profiles, dblDiamMax / 2, dblDiamMax / 2, 0)
        Dim path As Object = profiles.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ' Closed half-section for the turn shape: radius DiamMin/2 at the base, slope out to
        ' DiamMax/2, straight up to dblALt, then back along the axis.
        path.SetStartPoint(0, 0)
        path.AddLineTo(dblDiamMin / 2, 0)
        path.AddLineTo(dblDiamMax / 2, dblAHt)
        path.AddLineTo(dblDiamMax / 2, dblALt)
        path.AddLineTo(0, dblALt)

        path.AddLineTo(0, 0)

        Dim triSweep As Object = shape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        triSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        shape.Update()
        shape.ResetSizeBox()
    End Sub
End Module
