' Builds nut solids for IronCAD by adding extrude shapes to a parent part's history: a plain
' square nut body with a threaded bore, and the radial slots of a castle nut with an optional
' crown ring below them. Each builder follows the same steps: size the extrude, place its anchor,
' sketch closed paths on its profile, turn off edit handles, then call Update and ResetSizeBox.
' The castle-nut slot builder calls the crown builder itself and then moves its own Z start by the
' crown's height. Distances go to IronCAD in the caller's units, except thread finish positions,
' which are converted with PageUnitsToCent first.
Imports System.Math
Imports ICAOCommon
Imports IronCADCOMInterop
Imports Fasteners.Utils
Imports Fasteners.ConstantModule


Partial Module GeometryUtils

#Region "Public methods"

#Region "DADI"

    Public Sub CreaDadoQuadro(ByVal parent As Object, ByVal dblE As Double, ByVal dblD As Double, ByVal dblForo As Double, ByVal dblH As Double, ByVal dblPasso As Double)

        ' dblC is where each chamfer meets a side, measured from the centre, chosen so the four
        ' chamfer lines lie tangent to a circle of diameter dblD (each chamfer sits at (E/2 +
        ' C)/√2 = D/2 from the centre). Example: E=10, D=13 gives C ≈ 9.19 − 5 = 4.19.
        Dim dblC As Double = dblD / Sqrt(2) - dblE / 2
        ' A negative C would put the chamfer points past the centre lines. Clamping to zero turns
        ' the octagon into a diamond with its corners at the midpoints of the sides.
        If dblC < 0 Then dblC = 0
        Dim myHistory = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        Dim threadExtr = myHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
        InitializeSizebox(threadExtr, dblD / 2, dblD / 2, dblH)
        SetShapePosition(threadExtr, 0, 0, 0)
        SetShapeAnchorPosition(threadExtr, 0, 0, 0)
        threadExtr.Name = "Head"

        Dim threadProfileComp = threadExtr.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        Dim threadProfile = threadProfileComp.Profile
        SetShapePosition(threadProfile, 0, 0, 0)

        Dim threadPathComp = threadProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ' Closed octagon: the square of side dblE with its four corners cut off. The path ends
        ' back on its start point.
        threadPathComp.SetStartPoint(-dblE / 2, dblC)
        threadPathComp.AddLineTo(-dblC, dblE / 2)
        threadPathComp.AddLineTo(dblC, dblE / 2)
        threadPathComp.AddLineTo(dblE / 2, dblC)
        threadPathComp.AddLineTo(dblE / 2, -dblC)
        threadPathComp.AddLineTo(dblC, -dblE / 2)
        threadPathComp.AddLineTo(-dblC, -dblE / 2)
        threadPathComp.AddLineTo(-dblE / 2, -dblC)
        threadPathComp.AddLineTo(-dblE / 2, dblC)

        ' A second closed path inside the first leaves a round bore of diameter dblForo through
        ' the extrusion.
        threadPathComp = threadProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        threadPathComp.SetStartPoint(0, 0)
        threadPathComp.AddEllipse(0, 0, dblForo / 2)

        Dim threadSweep = threadExtr.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        threadSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ' Thread finish reference point, set a quarter of the bore diameter off the axis in X and
        ' Y and at half the nut height, converted to page units.
        Dim dblPosX As Double = PageUnitsToCent(parent.page, dblForo / 4)
        Dim dblPosY As Double = dblPosX
        Dim dblPosZ As Double = PageUnitsToCent(parent.page, dblH / 2)
        ' Surface finish on the parent is reset before the thread finish is applied to the new
        ' extrude.
        ResetSurfaceFinish(parent)
        SetSurfaceFinishThread(threadExtr, dblPosX, dblPosY, dblPosZ, dblForo, dblPasso)

        threadExtr.Update()
        threadExtr.ResetSizeBox()

        ' Called only after Update and ResetSizeBox, so it sees the finished shape.
        ReshapeQuadro(parent, dblD, dblH, False)

    End Sub

#End Region 'DADI

#Region "TESTE"

    Public Sub creaIntagli(ByVal parent As Object, _
                                    ByVal dblDiam As Double, _
                                    ByVal dblDiamFiletto As Double, _
                                    ByVal dblDCorona As Double, _
                                    ByVal dblInizioCorona As Double, _
                                    ByVal dblLScasso As Double, _
                                    ByVal dblHScasso As Double, _
                                    ByVal intNumCave As Double)
        Dim p = New ICPosition

        ' The crown is built only for a positive crown diameter. Its height is the slot height
        ' dblHScasso.
        If dblDCorona > 0 Then
            creaCorona(parent, dblDCorona, dblDiamFiletto, dblInizioCorona, dblHScasso)
            ' With a crown, the slots start one crown height further along Z than dblInizioCorona.
            dblInizioCorona = dblInizioCorona + dblHScasso
        End If

        '+++++++++++ SCASSI DEL DADO ++++++++++++++++++++ 
        Dim myHistory = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        Dim threadExtr = myHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
        ' Extrude depth is 5/8 of dblDiam, so after the profile is turned the cut reaches from the
        ' axis past the outer diameter.
        InitializeSizebox(threadExtr, dblLScasso / 2, dblLScasso / 2, dblDiam / 2 + dblDiam / 8)
        SetShapeAnchorPosition(threadExtr, 0, 0, -dblInizioCorona)
        SetShapePosition(threadExtr, 0, 0, 0)
        Dim threadSweep = threadExtr.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        ' Subtract mode makes this extrude cut material out of the nut body.
        threadSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triOperationType).value = IronCADCOMInterop.EyeShapeOperationTypes.triSubtract
        threadSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        threadExtr.Name = "Recess"

        Dim threadProfileComp = threadExtr.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        Dim threadProfile = threadProfileComp.Profile
        SetShapePosition(threadProfile, 0, 0, 0)

        ' Straight length of the slot, leaving half the slot width for the arc end. Example:
        ' dblHScasso=4, dblLScasso=2 gives n=3.
        Dim n = dblHScasso - dblLScasso / 2

        Dim threadPathComp = threadProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add

        threadPathComp.SetStartPoint(0, dblLScasso / 2)

        threadPathComp.AddLineTo(n, dblLScasso / 2)
        threadPathComp.AddArcTo(n, -dblLScasso / 2, 0.5)

        threadPathComp.AddLineTo(0, -dblLScasso / 2)

        threadPathComp.AddLineTo(0, dblLScasso / 2)

        ' Turns the profile 90° about Y so the sketch stands upright and the extrusion runs
        ' sideways from the axis.
        p.Shape = threadProfile
        p.PosX = 0
        p.PosY = 0
        p.PosZ = 0
        p.RotX = 0
        p.RotY = 1
        p.RotZ = 0
        p.RotAngle = 90
        p.SetShapePosition()
        p = Nothing

        
        threadExtr.Update()
        threadExtr.ResetSizeBox()

        ' Angle between neighbouring slots. Example: 6 slots give 60°.
        Dim dblStepAngle = 360 / intNumCave
        Dim i As Integer
        ' The first slot already exists, so only intNumCave − 1 copies are made. One slot gives no
        ' copies.
        For i = 1 To intNumCave - 1

            ' Each copy is made from the previous copy and turned by one more step, converted to
            ' radians. Six slots end with copies at 60° to 300°.
            threadExtr = threadExtr.Copy(True)
            threadExtr.Rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.triZ, (PI / 180) * dblStepAngle)

        Next
    End Sub

    Public Sub creaCorona(ByVal parent As Object, ByVal dblD As Double, ByVal dblForo As Double, ByVal dblHCorona As Double, ByVal dblAltCorona As Double)
        '++++++++++++++++++++++++++++++++++++++++++
        '+++++++++++ CORONA ++++++++++++++++++++++
        '++++++++++++++++++++++++++++++++++++++++++
        Dim History = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        Dim ExtrudeShape = History.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
        InitializeSizebox(ExtrudeShape, dblD / 2, dblD / 2, dblAltCorona)
        ' The anchor is placed at −dblHCorona on Z, and the ring extends dblAltCorona from there.
        SetShapeAnchorPosition(ExtrudeShape, 0, 0, -dblHCorona)
        SetShapePosition(ExtrudeShape, 0, 0, 0)
        ExtrudeShape.Name = "Body"
        Dim ProfileComp = ExtrudeShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        Dim Profile = ProfileComp.Profile
        SetShapePosition(Profile, 0, 0, 0)
        Dim Path = Profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        Path.SetStartPoint(0, 0)
        Path.AddEllipse(0, 0, dblD / 2)

        Path = Profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        Path.SetStartPoint(0, 0)
        ' Inner clearance circle is 20% wider than the thread diameter. Example: dblForo=10 gives
        ' radius 6.
        Path.AddEllipse(0, 0, dblForo / 2 * 1.2)

        Dim Sweep = ExtrudeShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        Sweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ExtrudeShape.Update()
        ExtrudeShape.ResetSizeBox()

    End Sub

#End Region 'TESTE

#End Region 'Public methods

End Module
