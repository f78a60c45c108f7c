' Cuts screw-head drive recesses by adding subtractive extrude shapes to the first history
' component of a parent part. The Pz routine calls the Ph routine, and the Ph routine first calls
' CreaRecessTypeCross. A Pz recess is therefore the cross recess, plus a notched-disc extrude,
' plus a drafted star-shaped extrude turned 45° about Z. Each added shape is sized width by width
' by negative depth, anchored at -Hpos on Z, named "Recess" and set to subtract with edit handles
' off. Each is updated only after its path is drawn.
Imports System.Math
Imports ICAOCommon
Imports IronCADCOMInterop

Partial Module GeometryUtils

    Public Sub CreaRecessTypePz(ByVal objParent As Object, ByVal dblHpos As Double, ByVal dblWidth As Double, ByVal dblDepth As Double, ByVal dblSlotLength As Double)
        Dim objShape As Object
        Dim objProfile As Object
        Dim objProf As Object
        Dim objPath As Object
        Dim tmpUtils As New UnitUtils
        Dim dblAngleSh As Double
        Dim oic As New ICPosition

        ' Builds the Ph recess, and through it the cross recess, first, so the shape added below
        ' joins the same history after those.
        CreaRecessTypePh(objParent, dblHpos, dblWidth, dblDepth, dblSlotLength)
        'copy and add operationtype
        objShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objProfile = objShape.Shapes(EyeShapeTypes.triExtrudeShape).Add()

        InitializeSizebox(objProfile, dblWidth, dblWidth, -dblDepth)
        SetShapeAnchorPosition(objProfile, 0, 0, -dblHpos)
        SetShapePosition(objProfile, 0, 0, 0)
        objProfile.Name = "Recess"
        objProf = objProfile.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objPath = objProf.Profile
        SetShapePosition(objPath, 0, 0, 0)
        ' Turns the new shape 45° about Z so the star tips drawn below lie on the diagonals rather
        ' than on the axes.
        oic.Shape = objProfile
        oic.PosX = 0
        oic.PosY = 0
        oic.PosZ = 0
        oic.RotX = 0
        oic.RotY = 0
        oic.RotZ = 1
        oic.RotAngle = 45
        oic.SetShapePosition()
        oic = Nothing

        objProfile.Components(EyeShapeComponentTypes.triSweep).Item(1).Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract
        objProfile.Components(EyeShapeComponentTypes.triSweep).Item(1).Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        ' The draft angle is the slope of depth over half the width, less a right angle: width 2
        ' and depth 1 give atan(1) - π/2 = -π/4.
        dblAngleSh = Math.Atan(dblDepth / (dblWidth / 2)) - (Math.PI / 2)
        objProfile.Components(EyeShapeComponentTypes.triSweep).Item(1).Variable(EyeSolidComponentVariables.triDraftPlaneSide).Value = dblAngleSh
        objPath = objPath.Components(EyeShapeComponentTypes.triPath).Add()

        ' Draws a four-pointed star with tips at half the slot length on each axis and inner
        ' corners at (±width/2, ±width/2), closed by returning to the start point.
        objPath.SetStartPoint(-dblSlotLength / 2, 0)

        objPath.AddLineTo(-dblWidth / 2, dblWidth / 2)
        objPath.AddLineTo(0, dblSlotLength / 2)
        objPath.AddLineTo(dblWidth / 2, dblWidth / 2)
        objPath.AddLineTo(dblSlotLength / 2, 0)
        objPath.AddLineTo(dblWidth / 2, -dblWidth / 2)
        objPath.AddLineTo(0, -dblSlotLength / 2)
        objPath.AddLineTo(-dblWidth / 2, -dblWidth / 2)
        objPath.AddLineTo(-dblSlotLength / 2, 0)
        objProfile.Update()
        objProfile.ResetSizeBox()

    End Sub

    Public Sub CreaRecessTypePh(ByVal objParent As Object, ByVal dblHpos As Double, ByVal dblWidth As Double, ByVal dblDepth As Double, ByVal dblSlotLength As Double)
        ' Adds the cross recess first; everything below is a second subtractive shape in the same
        ' history.
        CreaRecessTypeCross(objParent, dblHpos, dblWidth, dblDepth, dblSlotLength)
        Dim objShape As Object
        Dim objAnchor As Object
        Dim objProfile As Object
        Dim objPath As Object
        Dim objProf As Object

        objShape = objParent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        objProfile = objShape.Shapes(EyeShapeTypes.triExtrudeShape).Add()

        InitializeSizebox(objProfile, dblWidth, dblWidth, -dblDepth)
        SetShapeAnchorPosition(objProfile, 0, 0, -dblHpos)
        SetShapePosition(objProfile, 0, 0, 0)
        objProfile.Name = "Recess"

        ' Reuses the anchor component if the new shape already has one and otherwise adds one, so
        ' objAnchor always refers to an anchor.
        If objProfile.Components(EyeShapeComponentTypes.triAnchor).Count = 0 Then
            objAnchor = objProfile.Components(EyeShapeComponentTypes.triAnchor).Add()
        Else
            objAnchor = objProfile.Components(EyeShapeComponentTypes.triAnchor).Item(1)
        End If

        objProf = objProfile.Components(EyeShapeComponentTypes.triProfile).Item(1)
        objPath = objProf.Profile
        SetShapePosition(objPath, 0, 0, 0)
        objPath = objPath.Components(EyeShapeComponentTypes.triPath).Add()
        Dim dblA As Double
        ' This ratio is the arc argument: width minus width/√2, over width·√2, which is also each
        ' arc's chord length. Width cancels, so the ratio is about 0.2071 for any nonzero width;
        ' for example, width 2 gives (2 - 1.4142)/2.8284.
        dblA = (dblWidth - ((dblWidth / 2) ^ 2 + (dblWidth / 2) ^ 2) ^ 0.5) / ((dblWidth ^ 2 + dblWidth ^ 2) ^ 0.5)

        ' Traces a disc-like outline clockwise, with a rectangular notch width wide and width/2
        ' deep cut inward on each axis. The four arcs join the notch corners across the diagonals,
        ' and the last arc ends back at the start point.
        objPath.SetStartPoint(-dblWidth / 2, 3 * dblWidth / 2)
        objPath.AddLineTo(-dblWidth / 2, dblWidth)
        objPath.AddLineTo(dblWidth / 2, dblWidth)
        objPath.AddLineTo(dblWidth / 2, 3 * dblWidth / 2)
        objPath.AddArcTo(3 * dblWidth / 2, dblWidth / 2, -dblA)
        objPath.AddLineTo(dblWidth, dblWidth / 2)
        objPath.AddLineTo(dblWidth, -dblWidth / 2)
        objPath.AddLineTo(3 * dblWidth / 2, -dblWidth / 2)
        objPath.AddArcTo(dblWidth / 2, -3 * dblWidth / 2, -dblA)
        objPath.AddLineTo(dblWidth / 2, -dblWidth)
        objPath.AddLineTo(-dblWidth / 2, -dblWidth)
        objPath.AddLineTo(-dblWidth / 2, -3 * dblWidth / 2)
        objPath.AddArcTo(-3 * dblWidth / 2, -dblWidth / 2, -dblA)
        objPath.AddLineTo(-dblWidth, -dblWidth / 2)
        objPath.AddLineTo(-dblWidth, dblWidth / 2)
        objPath.AddLineTo(-3 * dblWidth / 2, dblWidth / 2)
        objPath.AddArcTo(-dblWidth / 2, 3 * dblWidth / 2, -dblA)

        ' Subtract makes this extrude remove material from the parent instead of adding it.
        objProfile.Components(EyeShapeComponentTypes.triSweep).Item(1).Variable(EyeSolidComponentVariables.triOperationType).Value = EyeShapeOperationTypes.triSubtract

        objProfile.Components(EyeShapeComponentTypes.triSweep).Item(1).Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        objProfile.Update()
        objProfile.ResetSizeBox()
    End Sub

End Module
