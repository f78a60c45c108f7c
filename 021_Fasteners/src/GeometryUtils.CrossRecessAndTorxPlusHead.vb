' Adds head features to a part through the first item of its history components. The first builder
' makes a cross recess from one subtracting extrusion plus a copy of it turned a quarter turn. The
' second builds an external TorxPlus head as a turned body followed by an extruded key. Each
' builder follows the same steps: create a shape, size and anchor its box, draw a closed path in
' the profile sketch, turn off edit handles, then call Update and ResetSizeBox.
' CreaTestaTorxPlusExternal passes its dblA and dblH to addTorxPlusExt, which ends by calling
' ReshapeTesta on the same parent.
Imports IronCADCOMInterop
Imports IronCADCOMInterop.EyeShapeComponentTypes
Imports IronCADCOMInterop.EyeShapeTypes
Imports IronCADCOMInterop.EyeSolidComponentVariables
Imports IronCADCOMInterop.EyeShapeOperationTypes
Imports IronCADCOMInterop.EyeActivatedEditHandles
Imports IronCADCOMInterop.EyePositionAndAnchorComponentVariables
Imports ICAOCommon
Imports System.Math

Partial Module GeometryUtils
    Public Sub CreaRecessTypeCross(ByVal objParent As Object, ByVal dblHpos As Double, ByVal dblWidth As Double, ByVal dblDepth As Double, ByVal dblSlotLength As Double)
        Dim geoHistory, geoShape, geoSweep, geoProfile, geoSketch, geoPath
        Dim editMove As ICPosition
        Dim geoShape2
        editMove = New ICPosition
        geoHistory = objParent.Components(triHistory).Item(1)
        geoShape = geoHistory.Shapes(triExtrudeShape).Add
        InitializeSizebox(geoShape, dblWidth, dblWidth, -dblDepth)
        SetShapeAnchorPosition(geoShape, 0, 0, dblWidth / 2)
        SetShapePosition(geoShape, 0, 0, 0)
        ' One ICPosition applies both the Z offset dblHpos and the -90 degree turn about the X
        ' axis, and is then released.
        With editMove
            .Shape = geoShape
            .PosX = 0#
            .PosY = 0#
            .PosZ = dblHpos
            .RotX = 1
            .RotY = 0
            .RotZ = 0
            .RotAngle = -90
            .SetShapePosition()
        End With
        editMove = Nothing
        geoShape.Name = "Recess"
        ' Reuses the sweep component if the new shape already has one, otherwise adds it, so the
        ' distances below always have a target.
        If geoShape.Components(triSweep).Count = 0 Then
            geoSweep = geoShape.Components(triSweep).Add 'sweep component
        Else
            geoSweep = geoShape.Components(triSweep).Item(1)
        End If
        ' Equal up and down distances of dblWidth/2 give a total extrusion of dblWidth, centred on
        ' the sketch plane.
        geoSweep.Variable(triExtrudeDistUp).Value = dblWidth / 2
        geoSweep.Variable(triExtrudeDistDown).Value = dblWidth / 2
        geoProfile = geoShape.Components(triProfile).Item(1) 'profile component
        geoSketch = geoProfile.Profile
        SetShapePosition(geoSketch, 0, 0, dblWidth / 2)

        'True Cross Geometry 
        '**************************************************************
        geoPath = geoSketch.Components(triPath).Add
        ' The closed profile is dblSlotLength wide for the first third of dblDepth, then tapers to
        ' dblWidth at full depth; with L=4, W=1 and D=3 the points are (-2,0), (2,0), (2,1),
        ' (0.5,3), (-0.5,3), (-2,1).
        geoPath.SetStartPoint(-(dblSlotLength / 2), 0)
        geoPath.AddLineTo(dblSlotLength / 2, 0)
        geoPath.AddLineTo(dblSlotLength / 2, dblDepth / 3)
        geoPath.AddLineTo(dblWidth / 2, dblDepth)
        geoPath.AddLineTo(-dblWidth / 2, dblDepth)
        geoPath.AddLineTo(-(dblSlotLength / 2), dblDepth / 3)
        geoPath.AddLineTo(-(dblSlotLength / 2), 0)
        '***************************************************************
        geoShape.Components(triSweep).Item(1).Variable(triOperationType).Value = triSubtract
        geoShape.Components(triSweep).Item(1).Variable(triActivatedEditHandles).Value = triNoEditHandles


        geoShape.Update()
        geoShape.ResetSizeBox()
        ' The copy, turned PI/2 about Y, forms the second arm of the cross; it is made after
        ' Update so it carries the finished profile and operation.
        geoShape2 = geoShape.Copy(True)
        geoShape2.Rotate(triY, PI / 2)
    End Sub
    Public Sub CreaTestaTorxPlusExternal(ByVal parent As Object, ByVal dblDW As Double, ByVal dblH As Double, ByVal dblA As Double, ByVal dblT As Double, ByVal dblK As Double)
        Dim geoHistory, geoShape, geoProfile, geoSketch, geoPath
        Dim geoSweep


        geoHistory = parent.Components(triHistory).Item(1)
        geoShape = geoHistory.Shapes(triTurnShape).Add
        InitializeSizebox(geoShape, dblDW, dblDW, dblH)
        ' The anchor and the sketch are both offset by dblDW/2 in X and Y, so the profile starts
        ' at the centre of the box.
        SetShapeAnchorPosition(geoShape, dblDW / 2, dblDW / 2, 0)
        SetShapePosition(geoShape, 0, 0, 0)
        geoShape.Name = "TorxPlus"
        geoProfile = geoShape.Components(triProfile).Item(1)
        geoSketch = geoProfile.Profile
        SetShapePosition(geoSketch, dblDW / 2, dblDW / 2, 0)
        geoPath = geoSketch.Components(triPath).Add
        ' The path runs out along the base to radius dblDW/2, up to 3/4 of dblT, steps in to
        ' radius dblA/2 at dblT, and rises to 1.5 times dblT. It then arcs back to the axis at
        ' height dblH-dblK and closes down the axis.
        geoPath.SetStartPoint(0, 0)
        geoPath.AddLineTo(dblDW / 2, 0)
        geoPath.AddLineTo(dblDW / 2, (dblT * 3 / 4))
        geoPath.AddLineTo(dblA / 2, dblT)
        geoPath.AddLineTo(dblA / 2, dblT + dblT * 0.5)
        geoPath.AddArcTo(0, dblH - dblK, -0.2)
        geoPath.AddLineTo(0, 0)
        geoSweep = geoShape.Components(triSweep).Item(1)
        geoSweep.Variable(triActivatedEditHandles).Value = triNoEditHandles
        geoShape.Update()
        geoShape.ResetSizeBox()

        ' The key size is 95 percent of dblA, so dblA=10 passes 9.5.
        addTorxPlusExt(parent, dblA * 0.95, dblH)


    End Sub

    Private Sub addTorxPlusExt(ByVal parent As Object, ByVal dblD As Double, ByVal dblH As Double)

        Dim geoHistory, geoShape, geoProfile, geoSketch, geoPath
        Dim geoSweep

        geoHistory = parent.Components(triHistory).Item(1)
        geoShape = geoHistory.Shapes(triExtrudeShape).Add
        ' The box is dblD/2 square, while the profile is drawn from the full dblD.
        InitializeSizebox(geoShape, dblD / 2, dblD / 2, dblH)
        SetShapePosition(geoShape, 0, 0, 0)
        SetShapeAnchorPosition(geoShape, 0, 0, 0)
        geoShape.Name = "TorxPlus Key"
        geoProfile = geoShape.Components(triProfile).Item(1)
        geoSketch = geoProfile.Profile
        SetShapePosition(geoSketch, 0, 0, 0)
        geoPath = geoSketch.Components(triPath).Add


        addTorxGeometryToProfile(geoPath, dblD)

        geoSweep = geoShape.Components(triSweep).Item(1)
        geoSweep.Variable(triActivatedEditHandles).Value = triNoEditHandles
        ' After the key is updated, ReshapeTesta receives 90 percent of dblD, which is 8.55 when
        ' dblA is 10.
        geoShape.Update()
        geoShape.ResetSizeBox()

        'insert for TorxPlus
        ReshapeTesta(parent, dblD * 0.9, dblH, 0, False)


    End Sub

End Module
