#Region "Imports"

Imports AppHost.VBA
Imports ICAOCommon
Imports IronCADCOMInterop
Imports System.Math
Imports garsaVikMain.GARSAVIKMain

#End Region

Module BearingsThrust

    Private Const SURFACE_INTERSECTION As Double = 0.5

    '#############################################################################################################
    'SUBROUTINE:   CreateTA
    'PURPOSE:       Create thrust angular bearing (both thrust contact rigidly secured to supports)
    'PARAMETERS:    -Parent: IC object under which to create bearing.
    '               -Values: -Bearing dimensions.
    '                        -Detail specifications (flags True if needed, False otherwise).
    '#############################################################################################################
    Public Sub CreateTA(ByVal Parent As Object, ByVal dblBoreDiameter As Double, _
                        ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, _
                        ByVal dblTopRingOutsideDiameter As Double, _
                        ByVal dblBottomRingInsideDiameter As Double, _
                        ByVal dblRadius1 As Double, ByVal dblBallDiameter As Double, _
                        ByVal bIsFullDetailed As Boolean, _
                        ByVal iShapeType As Integer, _
                        ByVal iBallNumber As Integer)

        ' The midpoint between the bottom ring inner radius
        ' and the outer radius, e.g. BRID 20 and OD 40 give 15. Callers pass it doubled as a
        ' diameter.
        Dim dblBallContactRadius As Double
        ' Height of the groove edges. The ball centre is at dblHeight/2 and the groove chord lies
        ' Sqrt(R^2 - r^2) below it. If the ball radius is smaller than dblArcBallRadius the root
        ' is of a negative number and gives NaN. E.g. H 10, Dball 8, r 2.5 gives 5 - 3.122 =
        ' 1.878.
        Dim dblZArcBallOffset As Double
        ' Half the chord of the groove arc, a quarter of the ring radial width, e.g. width 10
        ' gives 2.5.
        Dim dblArcBallRadius As Double
        ' Groove depth (sagitta) below the edge level, R - Sqrt(R^2 - r^2). With the numbers above
        ' this is 4 - 3.122 = 0.878.
        Dim dblBallOffset As Double
        ' Bulge is sagitta divided by chord length (2 * r), e.g. 0.878 / 5 = 0.176. The same
        ' convention gives 0.5 for the half circle of a ball.
        Dim dblBulge As Double
        Dim lngBallsNumber As Long
        Dim tSpinShapeData As tSpinShapeData
        Dim objPath As Object

        'Get little circle where sphere and ring are tangent.
        'First with respect to horizontal coordinates (those of the ring lateral face).
        dblBallContactRadius = (dblBottomRingInsideDiameter / 2) + _
                                 (dblOutsideDiameter - dblBottomRingInsideDiameter) / 4

        'Retrieve sphere radius.
        dblArcBallRadius = ((dblOutsideDiameter - dblBottomRingInsideDiameter) / 2) * 0.25

        'Retrieve lower ring height, first from its bottom face,
        'then from its external wall (only for calculations).
        dblZArcBallOffset = (dblHeight / 2) - ((dblBallDiameter / 2) ^ 2 - dblArcBallRadius ^ 2) ^ 0.5

        'Correct between external and internal face, add alignment.
        dblBallOffset = dblBallDiameter / 2 - ((dblHeight / 2) - dblZArcBallOffset)

        'Retrieve arc bulge.
        dblBulge = dblBallOffset / (dblArcBallRadius * 2)

        'Create lower ring.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "BottomRing"

        'Get path.
        objPath = tSpinShapeData.objPath

        'Starting from internal bottom.
        objPath.SetStartPoint(dblBottomRingInsideDiameter / 2, 0)
        'External bottom, lower edge.
        objPath.AddLineTo(dblOutsideDiameter / 2, 0)
        'External bottom, upper edge.
        objPath.AddLineTo(dblOutsideDiameter / 2, dblZArcBallOffset)
        'Start creating arc, contact between ring and ball.
        objPath.AddLineTo(dblBallContactRadius + dblArcBallRadius, dblZArcBallOffset)
        objPath.AddArcTo(dblBallContactRadius - dblArcBallRadius, dblZArcBallOffset, _
                         dblBulge)
        'Create straight part from the arc.
        objPath.AddLineTo(dblBottomRingInsideDiameter / 2, dblZArcBallOffset)
        'Returning to internal if vertical.
        objPath.AddLineTo(dblBottomRingInsideDiameter / 2, 0)


        ' Fillet indices count along the path built above, so inserting or reordering segments
        ' moves the rounding to other corners.
        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(3, dblRadius1)

        'Create section.
        UpdateSpinShape(tSpinShapeData)

        'Create upper ring.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "TopRing"

        'Get path.
        objPath = tSpinShapeData.objPath

        'Same x, every other y.
        objPath.SetStartPoint(dblBoreDiameter / 2, dblHeight - dblZArcBallOffset)
        'External, bottom edge.
        objPath.AddLineTo(dblBoreDiameter / 2, dblHeight)
        objPath.AddLineTo(dblTopRingOutsideDiameter / 2, dblHeight)
        objPath.AddLineTo(dblTopRingOutsideDiameter / 2, dblHeight - dblZArcBallOffset)
        objPath.AddLineTo(dblBallContactRadius + dblArcBallRadius, dblHeight - dblZArcBallOffset)
        ' This arc runs in the same direction as the bottom ring's arc, so the bulge sign is
        ' flipped to make the groove open downward toward the balls.
        objPath.AddArcTo(dblBallContactRadius - dblArcBallRadius, dblHeight - dblZArcBallOffset, _
                         -dblBulge)
        'TOP ALIGNMENT RETURNS HERE.
        objPath.AddLineTo(dblBoreDiameter / 2, dblHeight - dblZArcBallOffset)
        objPath.AddFilletAt(2, dblRadius1)
        objPath.AddFilletAt(4, dblRadius1)


        'Create section.
        UpdateSpinShape(tSpinShapeData)

        ' Without full detail only the rings are built.
        If bIsFullDetailed Then
            ' Counts below 4, including 0 or negative, are replaced by the computed fit, so an
            ' explicit count only applies from 4 upward.
            If iBallNumber >= 4 Then
                'Ball Number.
                lngBallsNumber = iBallNumber
            Else
                'Retrieve numbe of balls that fit inside bearing.
                lngBallsNumber = GetBallBearingCount(dblBallDiameter, dblBallContactRadius * 2)
            End If


            ' Z - sagitta equals dblHeight/2 - ball radius, the lowest point of the ball, because
            ' the half circle is drawn upward from z 0. E.g. 1.878 - 0.878 = 1.0 = 5 - 4.
            CreateThrustBearings(Parent, lngBallsNumber, dblZArcBallOffset - dblBallOffset, _
                        dblBallDiameter, dblBallContactRadius * 2, iShapeType)

        End If

        DestructSpinShapeData(tSpinShapeData)

    End Sub

    '#############################################################################################################
    'SUBROUTINE:   CreateTP
    'PURPOSE:       Create thrust simple (cylindrical) bearing (thrust that handles a single direction, with sliding
    '               plane for bearing).
    'PARAMETERS:    -Parent: IC object under which to create bearing.
    '               -Values: -Bearing dimensions.
    '                        -Detail specifications (flags True if needed, False otherwise).
    '#############################################################################################################
    Public Sub CreateTP(ByVal Parent As Object, ByVal dblBoreDiameter As Double, _
                        ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, _
                        ByVal dblTopRingInsideDiameter As Double, _
                        ByVal dblBottomRingOutsideDiameter As Double, _
                        ByVal dblRingThickness As Double, ByVal dblRadius1 As Double, _
                        ByVal bIsFullDetailed As Boolean, _
                        ByVal iShapeType As Integer, _
                        ByVal iBallNumber As Integer)

        Dim tSpinShapeData As tSpinShapeData
        Dim objPath As Object

        'Create lower ring.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "BottomRing"

        'Get path.
        objPath = tSpinShapeData.objPath

        'Starting from internal bottom.
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        'External bottom, lower edge.
        objPath.AddLineTo(dblBottomRingOutsideDiameter / 2, 0)
        'External bottom, upper edge.
        objPath.AddLineTo(dblBottomRingOutsideDiameter / 2, dblRingThickness)
        'Returning to internal.
        objPath.AddLineTo(dblBoreDiameter / 2, dblRingThickness)
        'Go back to initial point.
        objPath.AddLineTo(dblBoreDiameter / 2, 0)


        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(3, dblRadius1)

        'Create section.
        UpdateSpinShape(tSpinShapeData)

        'Create upper ring.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "TopRing"

        'Get path.
        objPath = tSpinShapeData.objPath

        'Same x, every other y.
        objPath.SetStartPoint(dblTopRingInsideDiameter / 2, dblHeight - dblRingThickness)
        'External, bottom edge.
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight - dblRingThickness)
        'External, top edge.
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight)
        'Internal, top edge.
        objPath.AddLineTo(dblTopRingInsideDiameter / 2, dblHeight)
        'Internal, bottom edge.
        objPath.AddLineTo(dblTopRingInsideDiameter / 2, dblHeight - dblRingThickness)
        'Fillet external vertical face.
        objPath.AddFilletAt(3, dblRadius1)
        objPath.AddFilletAt(5, dblRadius1)

        'Create section.
        UpdateSpinShape(tSpinShapeData)

        Dim dblRollerDiameter As Double
        ' The bore radius plus half the radial width left over by the roller. E.g.
        ' bore 20 and ring OD 40 give width 10, roller 8.5 and radius 10 + 0.75 = 10.75.
        Dim dblBallContactRadius As Double
        Dim lngRollerNumber As Long

        If bIsFullDetailed Then
            'Roller diameter.
            dblRollerDiameter = ((dblBottomRingOutsideDiameter - dblBoreDiameter) / 2) * 0.85
            'Diameter where cylinders are in contact.
            dblBallContactRadius = (dblBoreDiameter / 2) + (((dblBottomRingOutsideDiameter - _
                                     dblBoreDiameter) / 2) - dblRollerDiameter) / 2

            ' Same rule as for balls. The computed fit uses the gap height and the placement
            ' radius.
            If iBallNumber >= 4 Then
                'Roller number.
                lngRollerNumber = iBallNumber
            Else
                'Retrieve numbe of rollers that fit inside bearing.
                lngRollerNumber = GetCylindricalThrustRollerCount((dblHeight - (2 * dblRingThickness)), _
                                                                        dblBallContactRadius)
            End If


            ' The argument order puts the gap between the rings (dblHeight less both ring
            ' thicknesses) into dblCylindricalRollerDiameter and dblRollerDiameter into
            ' dblCylindricalRollerHeight. The roller is drawn standing along Z and then turned 90
            ' degrees by PositionRoller, so its length ends up radial. The Z offset is the middle
            ' of that gap.
            CreateThrustBearings(Parent, lngRollerNumber, dblRingThickness + ((dblHeight - _
                                 (2 * dblRingThickness)) / 2), 0, dblBallContactRadius * 2, _
                                 iShapeType, True, , (dblHeight - (2 * dblRingThickness)), _
                                 dblRollerDiameter)

        End If

        DestructSpinShapeData(tSpinShapeData)

    End Sub

    '#############################################################################################################
    'SUBROUTINE:   CreateTDA
    'PURPOSE:       Create double thrust angular bearing (central ring with sliding plane, both thrust contact 
    '               rigidly secured to supports).
    'PARAMETERS:    -Parent: IC object under which to create bearing.
    '               -Values: -Bearing dimensions.
    '                        -Detail specifications (flags True if needed, False otherwise).
    '#############################################################################################################
    Public Sub CreateTDA(ByVal Parent As Object, ByVal dblBoreDiameter As Double, _
                         ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, _
                         ByVal dblBottomRingInsideDiameter As Double, _
                         ByVal dblMiddleRingThickness As Double, _
                         ByVal dblRadius1 As Double, ByVal dblRadius3 As Double, _
                         ByVal dblBallDiameter As Double, ByVal bIsFullDetailed As Boolean, _
                         ByVal iShapeType As Integer, _
                         ByVal iBallNumber As Integer)

        ' Fraction of dblHeight at which the lower ball centre sits: Dball/2 + (H - 2*Dball)/3.
        ' The free height H - 2*Dball is split into three equal gaps: below the lower row, between
        ' the rows and above the upper row. E.g. H 30 and Dball 6 give a centre at 9 (fraction
        ' 0.3), with gaps of 6.
        Dim dblRingTopSegment As Double
        ' Same value as in CreateTA, the mean of the inner and outer radii.
        Dim dblBallContactRadius As Double
        Dim dblZArcBallOffset As Double
        Dim dblArcBallRadius As Double
        Dim dblBallOffset As Double
        Dim dblBulge As Double
        Dim dblMiddleArcRadius As Double
        Dim dblMiddleBulge As Double
        Dim lngBallsNumber As Long
        Dim tSpinShapeData As tSpinShapeData
        Dim objPath As Object
        ' First holds how far the top of the lower ball reaches past the middle ring's lower face.
        ' It is later reused for the lowest point of the lower ball.
        Dim dblUsefulHeight As Double

        'Proportion used to define distance 
        'between benches of bottom and space
        dblRingTopSegment = ((dblBallDiameter / 2 + _
                            ((dblHeight - dblBallDiameter * 2) / 3)) / dblHeight)

        'Retrieve sphere radius.
        dblArcBallRadius = ((dblOutsideDiameter - dblBottomRingInsideDiameter) / 2) * 0.25

        'Retrieve lower ring height, first from its bottom face,
        'then from its external wall (only for calculations).
        dblZArcBallOffset = dblHeight * dblRingTopSegment - _
                            (((dblBallDiameter / 2) ^ 2 - dblArcBallRadius ^ 2) ^ 0.5)

        'Correct between external and internal face, add alignment.
        dblBallOffset = dblBallDiameter / 2 - ((dblHeight * dblRingTopSegment) - dblZArcBallOffset)

        'Retrieve arc bulge.
        dblBulge = dblBallOffset / (dblArcBallRadius * 2)

        'Get central part of ring.
        dblBallContactRadius = ((dblOutsideDiameter + dblBottomRingInsideDiameter) / 4)

        'Create lower ring.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "BottomRing"

        'Get path.
        objPath = tSpinShapeData.objPath

        'Starting from internal bottom.
        objPath.SetStartPoint(dblBottomRingInsideDiameter / 2, 0)
        'External bottom, lower edge.
        objPath.AddLineTo(dblOutsideDiameter / 2, 0)
        'External bottom, upper edge.
        objPath.AddLineTo(dblOutsideDiameter / 2, dblZArcBallOffset)
        'Start creating arc, contact between ring and ball.
        objPath.AddLineTo(dblBallContactRadius + dblArcBallRadius, dblZArcBallOffset)
        objPath.AddArcTo(dblBallContactRadius - dblArcBallRadius, dblZArcBallOffset, _
                         dblBulge)
        'Create straight part from the arc.
        objPath.AddLineTo(dblBottomRingInsideDiameter / 2, dblZArcBallOffset)
        'Returning to internal if vertical.
        objPath.AddLineTo(dblBottomRingInsideDiameter / 2, 0)


        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(3, dblRadius1)

        'Create section.
        UpdateSpinShape(tSpinShapeData)

        ' Top of the lower ball (groove bottom + Dball) minus the middle ring's lower face, e.g.
        ' ball top 12 and face 11 give 1.
        dblUsefulHeight = dblBallDiameter - dblBallOffset + dblZArcBallOffset - _
                          ((dblHeight / 2) - (dblMiddleRingThickness / 2))
        ' The radius takes roots of lengths: it is worked out in millimetres and given in page units.
        dblMiddleArcRadius = Utils.ConvertMMtoScene(Parent.page, ((Utils.ConvertFromPageUnitToUnit(Parent.page, dblBallDiameter / 2, ICAOCommon.UnitUtils.ICUnit.ic_Millimeters) ^ 0.5) - _
                             (Utils.ConvertFromPageUnitToUnit(Parent.page, (dblBallDiameter / 2) - dblUsefulHeight, ICAOCommon.UnitUtils.ICUnit.ic_Millimeters) ^ 0.5)) ^ 0.5)
        ' Same bulge convention as the outer rings: depth divided by chord.
        dblMiddleBulge = dblUsefulHeight / (dblMiddleArcRadius * 2)

        'Create middle ring.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "MiddleRing"

        'Get path.
        objPath = tSpinShapeData.objPath

        objPath.SetStartPoint(dblBoreDiameter / 2, (dblHeight / 2) - (dblMiddleRingThickness / 2))
        objPath.AddLineTo(dblBallContactRadius - dblMiddleArcRadius, _
                          (dblHeight / 2) - (dblMiddleRingThickness / 2))
        objPath.AddArcTo(dblBallContactRadius + dblMiddleArcRadius, _
                         (dblHeight / 2) - (dblMiddleRingThickness / 2), dblMiddleBulge)
        objPath.AddLineTo(dblOutsideDiameter / 2, (dblHeight / 2) - (dblMiddleRingThickness / 2))
        objPath.AddLineTo(dblOutsideDiameter / 2, (dblHeight / 2) + (dblMiddleRingThickness / 2))
        objPath.AddLineTo(dblBallContactRadius + dblMiddleArcRadius, _
                          (dblHeight / 2) + (dblMiddleRingThickness / 2))
        ' The lower face arc runs from minus to plus and this one from plus to minus. The same
        ' bulge sign therefore gives grooves on both faces facing outward toward each ball row.
        objPath.AddArcTo(dblBallContactRadius - dblMiddleArcRadius, _
                         (dblHeight / 2) + (dblMiddleRingThickness / 2), dblMiddleBulge)
        objPath.AddLineTo(dblBoreDiameter / 2, (dblHeight / 2) + (dblMiddleRingThickness / 2))
        objPath.AddLineTo(dblBoreDiameter / 2, (dblHeight / 2) - (dblMiddleRingThickness / 2))


        objPath.AddFilletAt(1, dblRadius3)
        objPath.AddFilletAt(9, dblRadius3)

        'Create section.
        UpdateSpinShape(tSpinShapeData)

        'Create upper ring.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "MiddleRing"

        'Get path.
        objPath = tSpinShapeData.objPath

        objPath.SetStartPoint(dblBottomRingInsideDiameter / 2, dblHeight - dblZArcBallOffset)
        objPath.AddLineTo(dblBallContactRadius - dblArcBallRadius, dblHeight - dblZArcBallOffset)
        ' This arc runs the opposite way to the bottom ring's (minus r to plus r), so the positive
        ' bulge already mirrors the groove to open downward.
        objPath.AddArcTo(dblBallContactRadius + dblArcBallRadius, dblHeight - dblZArcBallOffset, _
                         dblBulge)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight - dblZArcBallOffset)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight)
        objPath.AddLineTo(dblBottomRingInsideDiameter / 2, dblHeight)
        objPath.AddLineTo(dblBottomRingInsideDiameter / 2, dblHeight - dblZArcBallOffset)

        objPath.AddFilletAt(5, dblRadius1)
        objPath.AddFilletAt(7, dblRadius1)


        'Create section.
        UpdateSpinShape(tSpinShapeData)

        If bIsFullDetailed Then
            'Set offset between tiles.
            dblUsefulHeight = dblZArcBallOffset - dblBallOffset

            If iBallNumber >= 4 Then
                'Ball Number.
                lngBallsNumber = iBallNumber
            Else
                'Retrieve number of balls that fit inside bearing.
                lngBallsNumber = GetBallBearingCount(dblBallDiameter, dblBallContactRadius * 2)
            End If

            'Create both balls lines.
            CreateThrustBearings(Parent, lngBallsNumber, dblUsefulHeight, _
                        dblBallDiameter, dblBallContactRadius * 2, iShapeType)
            ' The top row is mirrored about mid-height: its lowest point is dblHeight - lower-row
            ' bottom - Dball. With the numbers above that is 30 - 6 - 6 = 18.
            CreateThrustBearings(Parent, lngBallsNumber, dblHeight - dblUsefulHeight - dblBallDiameter, _
                        dblBallDiameter, dblBallContactRadius * 2, iShapeType)
        End If

        DestructSpinShapeData(tSpinShapeData)

    End Sub

    '#############################################################################################################
    'SUBROUTINE:   CreateTS
    'PURPOSE:       Create thrust spherical roller bearing (shaft washer below, housing washer above, barrel
    '               rollers between them leaning on the pitch circle).
    'PARAMETERS:    -Parent: IC object under which to create bearing.
    '               -Values: -Bearing dimensions (bore, outside, height, housing washer bore, shaft washer
    '                         outside, roller diameter, pitch, washers' height, fillet, rollers per bearing).
    '                        -Detail specifications (flags True if needed, False otherwise).
    '#############################################################################################################
    Public Sub CreateTS(ByVal Parent As Object, ByVal dblBoreDiameter As Double, _
                        ByVal dblOutsideDiameter As Double, ByVal dblHeight As Double, _
                        ByVal dblHousingWasherBore As Double, _
                        ByVal dblShaftWasherOutside As Double, _
                        ByVal dblRollerDiameter As Double, ByVal dblPitch As Double, _
                        ByVal dblWashersHeight As Double, ByVal dblRadius1 As Double, _
                        ByVal dblRollersPerBearing As Double, _
                        ByVal bIsFullDetailed As Boolean, _
                        ByVal iShapeType As Integer, _
                        ByVal iBallNumber As Integer)

        Dim tSpinShapeData As tSpinShapeData
        Dim objPath As Object
        'Each washer takes half of the height the rollers leave.
        Dim dblRingThickness As Double = dblWashersHeight / 2
        If dblRingThickness <= 0 Or dblRingThickness >= dblHeight / 2 Then dblRingThickness = dblHeight / 4

        'Create lower (shaft) washer.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "BottomRing"
        objPath = tSpinShapeData.objPath
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        objPath.AddLineTo(dblShaftWasherOutside / 2, 0)
        objPath.AddLineTo(dblShaftWasherOutside / 2, dblRingThickness)
        objPath.AddLineTo(dblBoreDiameter / 2, dblRingThickness)
        objPath.AddLineTo(dblBoreDiameter / 2, 0)
        objPath.AddFilletAt(1, dblRadius1)
        UpdateSpinShape(tSpinShapeData)

        'Create upper (housing) washer.
        tSpinShapeData = AddSpinShape(Parent)
        tSpinShapeData.cPart.Shape.Name = "TopRing"
        objPath = tSpinShapeData.objPath
        objPath.SetStartPoint(dblHousingWasherBore / 2, dblHeight - dblRingThickness)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight - dblRingThickness)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight)
        objPath.AddLineTo(dblHousingWasherBore / 2, dblHeight)
        objPath.AddLineTo(dblHousingWasherBore / 2, dblHeight - dblRingThickness)
        objPath.AddFilletAt(3, dblRadius1)
        UpdateSpinShape(tSpinShapeData)

        If bIsFullDetailed Then
            Dim dblGap As Double = dblHeight - (2 * dblRingThickness)
            'Rollers sit on the circle midway between the washers' free edges.
            Dim dblContactDiameter As Double = (dblShaftWasherOutside + dblHousingWasherBore) / 2
            Dim lngRollerNumber As Long
            If iBallNumber >= 4 Then
                lngRollerNumber = iBallNumber
            ElseIf dblRollersPerBearing >= 4 Then
                lngRollerNumber = CLng(dblRollersPerBearing)
            Else
                lngRollerNumber = GetCylindricalThrustRollerCount(dblGap, dblContactDiameter / 2)
            End If
            'Barrel rollers as long as the gap, wider in the middle than at their ends.
            CreateThrustBearings(Parent, lngRollerNumber, dblRingThickness + dblGap / 2, 0, dblContactDiameter, _
                                 iShapeType, False, True, , , dblRollerDiameter * 0.8, dblRollerDiameter, _
                                 dblGap, 0.1, 0)
        End If

        DestructSpinShapeData(tSpinShapeData)

    End Sub

    '#############################################################################################################
    'SUBROUTINE:   CreateThrustBearings
    'PURPOSE:       CREATION OF A THRUST BEARING, SPHERIC, ONE OF THE TWO BODIES
    'PARAMETERS:    -objParent: IC object under which to create bearing.
    '               -lngNumber: bearing number (Long)
    '               -dblBottomOffset: offset from zero
    '               -dblBallDiameter: Diameter ball/roller
    '               -dblBearingDiameter: Bowl bearing diameter
    '               - dblCylindricalRollerDiameter: Cylindrical roller diameter (Double)
    '               - dblCylindricalRollerHeight: Roller height (Double)
    '               - dblSphericalRollerInsideDiameter: Spherical roller inside diameter (Double)
    '               - dblSphericalRollerOutsideDiameter: Spherical roller outside diameter (Double)
    '               - dblSphericalRollerHeight: Spherical roller height (Double)
    '               - dblSphericalRollerEllipticalRatio: Spherical roller elliptical ratio (Double)
    '               - dblSphericalRollerRotationAngle: Spherical roller rotation angle (Double)
    '               - bIsCylindricalRoller: Boolean flag, True if pin is to be created, False otherwise (Boolean)
    '               - bIsSphericalRoller: Boolean flag, True if pin is to be created, False otherwise (Boolean)
    '#############################################################################################################
    Public Sub CreateThrustBearings(ByVal objParent As Object, ByVal lngNumber As Long, _
                                    ByVal dblBottomOffset As Double, _
                                    ByVal dblBallDiameter As Double, _
                                    ByVal dblBearingDiameter As Double, _
                                    ByVal iShapeType As Integer, _
                                    Optional ByVal bIsCylindricalRoller As Boolean = False, _
                                    Optional ByVal bIsSphericalRoller As Boolean = False, _
                                    Optional ByVal dblCylindricalRollerDiameter As Double = Nothing, _
                                    Optional ByVal dblCylindricalRollerHeight As Double = Nothing, _
                                    Optional ByVal dblSphericalRollerInsideDiameter As Double = Nothing, _
                                    Optional ByVal dblSphericalRollerOutsideDiameter As Double = Nothing, _
                                    Optional ByVal dblSphericalRollerHeight As Double = Nothing, _
                                    Optional ByVal dblSphericalRollerEllipticalRatio As Double = Nothing, _
                                    Optional ByVal dblSphericalRollerRotationAngle As Double = Nothing)



        Dim dblStep As Double
        Dim dblAngle As Double
        Dim dblX As Double
        Dim dblY As Double
        Dim MyStart As Long
        Dim tMinor As Object
        Dim tMajor As Object

        ' The container is a Wert shape when iShapeType is 0 and a Bowl for any other value.
        Dim objHx1 As Object
        Dim nShape As ICShape
        Dim nLoc As ICPosition

        Dim n2Shape As ICShape
        Dim n2Loc As ICPosition

        Dim objShape As Object
        Dim objProfile As Object
        Dim objLine As Object

        ' The ball becomes 5% smaller than the groove arcs, which are built from the full
        ' diameter. Its lowest point stays on dblBottomOffset. Roller sizes are not scaled.
        dblBallDiameter = dblBallDiameter * 0.95

        'Retrieve shape history.
        tMajor = GetShapeHistory(objParent)

        'Control when circular, elliptic or cylindrical (wert).
        If iShapeType = 0 Then
            'ICEyeShapeType_Wert.
            objHx1 = tMajor.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeWert).Add
        Else
            'ICEyeShapeType_Bowl.
            objHx1 = tMajor.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeBowl).Add
        End If


        'Initialize ICPosition wrapper.
        nLoc = New ICPosition


        'Get Position object.
        nLoc.Shape = objHx1

        'Zero out parameters.
        nLoc.Zero(ICPosition.ICZeroParameters.eyeZeroPosition Or _
                 ICPosition.ICZeroParameters.eyeZeroRotation)

        'Applies position.
        nLoc.SetShapePosition()

        'Turn Size Box off - regardless of the toggle value.
        TurnOffSizeboxHandles(objHx1)
        objHx1.Name = "Rollers"

        'Compute positions of the balls.
        'First retrieve shape history.
        tMajor = GetShapeHistory(objHx1)

        'Create spheric shape.
        nShape = New ICShape

        'Get shape object.
        nShape.Shape = tMajor.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeWert).Add

        'Get position.
        nLoc = nShape.Position

        'Zero out parameters.
        nLoc.Zero(ICPosition.ICZeroParameters.eyeZeroPosition Or _
                    ICPosition.ICZeroParameters.eyeZeroRotation)

        'Set ball relative position.
        nLoc.PosZ += dblBottomOffset

        'Applies position.
        nLoc.SetShapePosition()

        'Initialize ICShape.
        n2Shape = New ICShape

        tMinor = nShape.History

        'Copy part.
        n2Shape.Shape = tMinor.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeShapeCopy).Add

        'Get copy position.
        nLoc = n2Shape.Position
        'Zero out parameters.
        nLoc.Zero(ICPosition.ICZeroParameters.eyeZeroPosition Or _
                    ICPosition.ICZeroParameters.eyeZeroRotation)

        'Get copied section.
        nLoc.SetShapePosition()

        'Get Profile collection.
        objShape = n2Shape.Component(15, True)
        objProfile = objShape.Profile

        'Draw sphere line.
        objLine = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentLine).Add

        ' If both roller flags are set the cylindrical branch wins. With neither set a ball is
        ' drawn.
        If bIsCylindricalRoller Then
            'Create rectangle.
            objLine.SetStartPoint(0, 0)
            objLine.AddLineTo(dblCylindricalRollerDiameter / 2, 0)
            objLine.AddLineTo(dblCylindricalRollerDiameter / 2, dblCylindricalRollerHeight)
            objLine.AddLineTo(0, dblCylindricalRollerHeight)
            objLine.AddLineTo(0, 0)

        ElseIf bIsSphericalRoller Then

            objLine.SetStartPoint(0, 0)
            objLine.AddLineTo(dblSphericalRollerInsideDiameter / 2, 0)
            objLine.AddArcTo(dblSphericalRollerOutsideDiameter / 2, dblSphericalRollerHeight, _
                                 -dblSphericalRollerEllipticalRatio)
            objLine.AddLineTo(0, dblSphericalRollerHeight)
            objLine.AddLineTo(0, 0)

        Else
            'Create half circle.
            objLine.SetStartPoint(0, 0)
            ' Bulge 0.5 is a half circle on a chord along the axis from 0 to dblBallDiameter.
            ' Revolving it gives a full sphere resting on z 0.
            objLine.AddArcTo(0, dblBallDiameter, 0.5)
            objLine.AddLineTo(0, 0)
        End If

        'Create revolve.
        n2Shape.Shape.Update()
        n2Shape.Shape.ResetSizeBox()

        ' Angular pitch in radians, e.g. 8 elements give 0.785 (45 degrees). A count of 0 gives
        ' Infinity rather than an error, the loop below is skipped, and the single element at
        ' angle 0 is still placed.
        dblStep = (2 * PI) / lngNumber


        'Then create the others.
        For MyStart = 1 To lngNumber - 1
            ' Debug.Print runs only in builds with DEBUG defined.
            Debug.Print("Single Row " & CStr(MyStart) & " of " & CStr(lngNumber))

            'Set angle.
            dblAngle = MyStart * dblStep

            'Get vertex base coordinates.
            dblX = Cos(dblAngle) * (dblBearingDiameter / 2)
            dblY = Sin(dblAngle) * (dblBearingDiameter / 2)

            'Get ball copy, rigidly secured to its model.
            n2Shape = New ICShape
            ' Copies are taken from nShape while it still sits on the axis, so each copy only
            ' needs the Cos/Sin offset added.
            n2Shape.Shape = nShape.Shape.Copy(True)

            n2Loc = New ICPosition
            n2Loc = n2Shape.Position

            'Sums ball base coordinates.
            n2Loc.PosX += dblX
            n2Loc.PosY += dblY
            n2Loc.SetShapePosition()

            'Set relative position.

            If bIsCylindricalRoller Then
                PositionRoller(n2Loc.Shape, dblAngle)
            ElseIf bIsSphericalRoller Then
                PositionRoller(n2Loc.Shape, dblAngle, True, dblSphericalRollerRotationAngle)
            End If


        Next

        'Finally create last ball.
        n2Loc = New ICPosition
        ' The original element is moved to angle 0 only after all copies exist. Moving it earlier
        ' would add the radius twice to every copy.
        n2Loc = nShape.Position

        'Sums ball base coordinates.
        n2Loc.PosX += dblBearingDiameter / 2
        n2Loc.SetShapePosition()

        'Set relative angle.
        If bIsCylindricalRoller Then

            ' The element at angle 0 still needs the Y turn, which is why PositionRoller is called
            ' with zero.
            PositionRoller(n2Loc.Shape, 0)
        ElseIf bIsSphericalRoller Then
            PositionRoller(n2Loc.Shape, 0, True, dblSphericalRollerRotationAngle)

        End If

        'Clean up.
        nShape = Nothing
        nLoc = Nothing
        n2Shape = Nothing
        n2Loc = Nothing
    End Sub
    '#############################################################################################################
    'SUBROUTINE:   PositionRoller(ByVal Shape As Object, ByVal RadianAngle As Double, Optional ByVal bAngleSpecified As Boolean = False, Optional ByVal dblRotationAngle As Double = Nothing)
    'PURPOSE:       Rotates roller around various axes
    'PARAMETERS:    -Shape: an ICOM shape
    '               -RadianAngle: anlge between roller and the center of the bearing
    '               -bAngleSpecified: Boolean flag is True if you want to rotate the shape by a different angle
    '               -dblRotationAngle: Specified angle for roller rotation
    '#############################################################################################################
    Private Sub PositionRoller(ByVal Shape As Object, ByVal RadianAngle As Double, Optional ByVal bAngleSpecified As Boolean = False, Optional ByVal dblRotationAngle As Double = Nothing)

        ' The Z turn aligns the element with its spoke. The angle is in radians and the following
        ' Y turn comes after it. Swapping the two calls changes the final orientation.
        Shape.Rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAngleZ, RadianAngle)
        If bAngleSpecified = True Then
            ' The caller supplies the tilt for spherical rollers. Otherwise the roller drawn along
            ' Z is laid down by a quarter turn.
            Shape.Rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAngleY, dblRotationAngle)
        Else
            'Set relative angle for cylindrical roller to 90
            Shape.Rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAngleY, 1.5707963267948966)
        End If
    End Sub

End Module
