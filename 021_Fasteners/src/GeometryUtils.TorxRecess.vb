' Builds the solids for a Torx-style screw head: a revolved head with a rounded top edge, and a
' recess cut as two subtracted extrusions. The first extrusion is a shallow circular counterbore
' and the second a six-lobed profile made of circular arcs. CreaRecessTorxPlus adds both
' extrusions to the parent's first history component and passes the second one's path to
' addTorxGeometryToProfile. That routine turns each arc's radius into the ratio AddArcTo takes by
' calling calcEllipticalRatioUsingRadius. CreaCalottaTorx works on its own and revolves a
' half-section profile into the head.
Imports IRONCADCOMINTEROP
Imports ICAOCommon.UnitUtils

Partial Friend Module GeometryUtils

    ''' <summary>
    ''' Traces the lobed outline on objPath, starting at (dblD/2, 0). Every arc is built the same
    ''' way: the centre is the current point minus r·(cos a, sin a), and the end point is that
    ''' centre plus r·(cos b, sin b). So each step sweeps an arc of radius r from angle a to angle
    ''' b, offset by i degrees.
    ''' </summary>
    Private Sub addTorxGeometryToProfile(objPathSC As Object, dblD As Double)
        Dim dblX0 As Double
        Dim dblY1 As Double
        Dim dblY0 As Double
        Dim dblX1 As Double
        Dim sngStartX As Double
        Dim sngDl As Double
        Dim sngD2 As Double
        sngStartX = dblD / 2.0#
        ' Both arc radii scale with the outer radius. For dblD = 10, sngStartX = 5, sngD2 ≈ 2.115
        ' and sngDl = 0.4.
        sngD2 = sngStartX / 2.364
        sngDl = sngStartX / 12.5
        objPathSC.SetStartPoint(sngStartX, 0)
        dblX0 = sngStartX
        dblY0 = 0.0#

        Dim i As Integer = 0
        Do
            ' For dblD = 10 the centre is (2.885, 0) and the arc ends near (4.769, 0.960), 27
            ' degrees around a circle of radius sngD2.
            dblX1 = dblX0 - sngD2 * Math.Cos((i + 0) * Math.PI / 180.0#) + sngD2 * Math.Cos((i + 27) * Math.PI / 180.0#)
            dblY1 = dblY0 - sngD2 * Math.Sin((i + 0) * Math.PI / 180.0#) + sngD2 * Math.Sin((i + 27) * Math.PI / 180.0#)
            Dim dblArcRatio As Double
            dblArcRatio = calcEllipticalRatioUsingRadius(dblX0, dblY0, dblX1, dblY1, sngD2)
            ' A negative ratio is passed where the sweep angle increases (0→27, 27→104, 315→392,
            ' 33→60) and a positive one where it decreases. The sign therefore carries the turning
            ' direction of each arc.
            objPathSC.AddArcTo(dblX1, dblY1, -dblArcRatio)

            dblY0 = dblY1
            dblX0 = dblX1

            dblX1 = dblX0 - sngDl * Math.Cos((i + 27) * Math.PI / 180.0#) + sngDl * Math.Cos((i + 104) * Math.PI / 180.0#)
            dblY1 = dblY0 - sngDl * Math.Sin((i + 27) * Math.PI / 180.0#) + sngDl * Math.Sin((i + 104) * Math.PI / 180.0#)
            dblArcRatio = calcEllipticalRatioUsingRadius(dblX0, dblY0, dblX1, dblY1, sngDl)
            objPathSC.AddArcTo(dblX1, dblY1, -dblArcRatio)

            dblY0 = dblY1
            dblX0 = dblX1

            dblX1 = dblX0 - sngDl * Math.Cos((i + 280) * Math.PI / 180.0#) + sngDl * Math.Cos((i + 240) * Math.PI / 180.0#)
            dblY1 = dblY0 - sngDl * Math.Sin((i + 280) * Math.PI / 180.0#) + sngDl * Math.Sin((i + 240) * Math.PI / 180.0#)
            dblArcRatio = calcEllipticalRatioUsingRadius(dblX0, dblY0, dblX1, dblY1, sngDl)
            objPathSC.AddArcTo(dblX1, dblY1, dblArcRatio)

            dblY0 = dblY1
            dblX0 = dblX1

            dblX1 = dblX0 - sngD2 * Math.Cos((i + 236) * Math.PI / 180.0#) + sngD2 * Math.Cos((i + 183) * Math.PI / 180.0#)
            dblY1 = dblY0 - sngD2 * Math.Sin((i + 236) * Math.PI / 180.0#) + sngD2 * Math.Sin((i + 183) * Math.PI / 180.0#)
            dblArcRatio = calcEllipticalRatioUsingRadius(dblX0, dblY0, dblX1, dblY1, sngD2)
            objPathSC.AddArcTo(dblX1, dblY1, dblArcRatio)

            dblY0 = dblY1
            dblX0 = dblX1

            dblX1 = dblX0 - sngDl * Math.Cos((i + 183) * Math.PI / 180.0#) + sngDl * Math.Cos((i + 135) * Math.PI / 180.0#)
            dblY1 = dblY0 - sngDl * Math.Sin((i + 183) * Math.PI / 180.0#) + sngDl * Math.Sin((i + 135) * Math.PI / 180.0#)
            dblArcRatio = calcEllipticalRatioUsingRadius(dblX0, dblY0, dblX1, dblY1, sngDl)
            objPathSC.AddArcTo(dblX1, dblY1, dblArcRatio)

            dblY0 = dblY1
            dblX0 = dblX1

            dblX1 = dblX0 - sngDl * Math.Cos((i + 315) * Math.PI / 180.0#) + sngDl * Math.Cos((i + 32) * Math.PI / 180.0#)
            dblY1 = dblY0 - sngDl * Math.Sin((i + 315) * Math.PI / 180.0#) + sngDl * Math.Sin((i + 32) * Math.PI / 180.0#)
            dblArcRatio = calcEllipticalRatioUsingRadius(dblX0, dblY0, dblX1, dblY1, sngDl)
            objPathSC.AddArcTo(dblX1, dblY1, -dblArcRatio)

            dblY0 = dblY1
            dblX0 = dblX1

            ' This arc ends at angle i+60 on a sngD2 circle. The next pass starts its first arc at
            ' that same angle with the same radius, so consecutive lobes join on one circle.
            dblX1 = dblX0 - sngD2 * Math.Cos((i + 33) * Math.PI / 180.0#) + sngD2 * Math.Cos((i + 60) * Math.PI / 180.0#)
            dblY1 = dblY0 - sngD2 * Math.Sin((i + 33) * Math.PI / 180.0#) + sngD2 * Math.Sin((i + 60) * Math.PI / 180.0#)
            dblArcRatio = calcEllipticalRatioUsingRadius(dblX0, dblY0, dblX1, dblY1, sngD2)
            objPathSC.AddArcTo(dblX1, dblY1, -dblArcRatio)

            dblY0 = dblY1
            dblX0 = dblX1
            ' i takes the values 0, 60, …, 300, giving six lobe repetitions of seven arcs each (42
            ' arcs). The loop exits once i reaches 360.
            i += 60
            If (i > 300) Then Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' Returns the sagitta of the minor arc divided by its chord length. The sagitta is H = r −
    ''' √(r² − (L/2)²), where L is the distance between the two points. Every arc above spans under
    ''' 180 degrees, so the minor arc is the right one.
    ''' </summary>
    Private Function calcEllipticalRatioUsingRadius(dX0 As Double, _
                                                    dY0 As Double, _
                                                    dX1 As Double, _
                                                    dY1 As Double, _
                                                    dRadius As Double) As Double
        Dim dXLen As Double
        Dim dYLen As Double
        dXLen = dX1 - dX0 : dYLen = dY1 - dY0

        Dim dLen As Double
        dLen = Math.Sqrt(dXLen ^ 2.0 + dYLen ^ 2.0)

        Dim dAsta As Double
        ' The chord must not exceed 2·dRadius, or this root is taken of a negative number.
        ' Distinct end points are also needed, since dLen is used as the divisor below.
        dAsta = Math.Sqrt(dRadius ^ 2.0 - (dLen / 2.0) ^ 2.0)

        Dim H As Double
        H = dRadius - dAsta

        ' Example with r = 2.115 and a 27-degree arc: L ≈ 0.987, the root ≈ 2.056, H ≈ 0.059, so
        ' the ratio ≈ 0.06.
        Return H / dLen
    End Function

    ''' <summary>
    ''' Cuts the recess into objParent with two extrusions, both anchored at depth −dblHpos. First
    ''' comes a circle of diameter dblD that is only SzCube deep, then the six-lobed profile
    ''' dblDepth deep. Both are set to subtract, and edit handles are disabled.
    ''' </summary>
    Public Sub CreaRecessTorxPlus(objParent As Object, _
                             dblHpos As Double, _
                             dblD As Double, _
                             dblDepth As Double)

        Dim obj, objPaths, objPath, objProfile, objProfile2 As Object
        Dim SzCube As Double

        obj = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        objProfile = obj.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add

        ' SzCube is 0.2 mm expressed in inches, converted through the parent's page. The size box
        ' uses its negated value as the extrusion height, the same sign convention as −dblDepth
        ' later.
        SzCube = Utils.ConvertFromUnitToUnit(objParent.page, 2.0 / 10.0, ICUnit.icMillimeters, ICUnit.icInch)
        Call Utils.InitializeSizebox(objProfile, dblD, dblD, -SzCube)
        Call Utils.SetShapeAnchorPosition(objProfile, 0, 0, -dblHpos)
        Call Utils.SetShapePosition(objProfile, 0, 0, 0)
        objProfile.Name = "Cbore Recess"

        objProfile2 = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        objPaths = objProfile2.Profile
        Call Utils.SetShapePosition(objPaths, 0, 0, 0)
        objPath = objPaths.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        objPath.SetStartPoint(0, 0)
        ' The counterbore profile is a single full circle of radius dblD/2 centred on the axis.
        objPath.AddEllipse(0, 0, dblD / 2.0)

        objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.triOperationType).Value = _
        IronCADCOMInterop.EyeShapeOperationTypes.triSubtract

        objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = _
        IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ' The first shape is updated and its size box reset before the history component is
        ' fetched again for the second extrusion.
        objProfile.Update
        objProfile.ResetSizeBox
        obj = objParent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        objProfile = obj.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add

        Call Utils.InitializeSizebox(objProfile, dblD, dblD, -dblDepth)
        Call Utils.SetShapeAnchorPosition(objProfile, 0, 0, -dblHpos)
        Call Utils.SetShapePosition(objProfile, 0, 0, 0)
        objProfile.Name = "TorxPlus Recess"

        objProfile2 = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        objPaths = objProfile2.Profile
        Call Utils.SetShapePosition(objPaths, 0, 0, 0)
        objPath = objPaths.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add()

        ' The lobe geometry is written directly into this new path. Its outer radius is dblD/2,
        ' the same as the counterbore circle.
        addTorxGeometryToProfile(objPath, dblD)

        objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.triOperationType).Value = _
            IronCADCOMInterop.EyeShapeOperationTypes.triSubtract

        objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = _
            IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        objProfile.Update
        objProfile.ResetSizeBox

    End Sub

    ''' <summary>
    ''' Adds a revolved shape named "Head" to parent. Its half-section runs from the axis out to the
    ''' head radius and up to dblHCalotta − dblHIncasso. An arc then rounds in to radius
    ''' dblDiamIncavo/2 at the full height dblHCalotta, and the outline returns along the top and
    ''' down the axis.
    ''' </summary>
    Public Sub CreaCalottaTorx(parent As Object, dblDTesta As Double, dblHCalotta As Double, dblHIncasso As Double, dblDiamIncavo As Double)
        Dim objProfile, objPaths, objPath, objHead, objSweep As Object
        Dim obj As Object

        obj = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        objHead = obj.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        Call Utils.InitializeSizebox(objHead, dblDTesta, dblDTesta, dblHCalotta)
        Call Utils.SetShapeAnchorPosition(objHead, dblDTesta / 2, dblDTesta / 2, 0)
        Call Utils.SetShapePosition(objHead, 0, 0, 0)
        objHead.Name = "Head"
        objProfile = objHead.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        objPaths = objProfile.Profile
        Call Utils.SetShapePosition(objPaths, dblDTesta / 2, dblDTesta / 2, 0)
        objPath = objPaths.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        objPath.SetStartPoint(0, 0)
        ' Example with dblDTesta = 10, dblHCalotta = 4, dblHIncasso = 1 and dblDiamIncavo = 6: the
        ' outline passes (0,0), (5,0), (5,3), (3,4), (0,4) and back to (0,0).
        objPath.AddLineTo(dblDTesta / 2, 0)
        objPath.AddLineTo(dblDTesta / 2, dblHCalotta - dblHIncasso)
        ' This is a fixed shallow bulge ratio, not derived from a radius. Its negative sign
        ' matches the convention used for the recess arcs.
        objPath.AddArcTo(dblDiamIncavo / 2, dblHCalotta, -0.05)
        objPath.AddLineTo(0, dblHCalotta)
        objPath.AddLineTo(0, 0)
        objSweep = objHead.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        ' Only the edit handles are changed here. The head keeps the default sweep operation,
        ' unlike the two recess extrusions, which are set to subtract.
        objSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        objHead.Update()
        objHead.ResetSizeBox()
    End Sub

End Module
