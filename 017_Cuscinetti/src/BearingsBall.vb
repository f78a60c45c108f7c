''' <summary>
''' Every Create sub draws ring cross-sections in profile coordinates where x is a radius (half of
''' the diameter arguments) and y runs from 0 to dblThickness along the axis. UpdateSpinShape then
''' turns each closed path into a ring.
''' </summary>
Module BearingsBall

    ''' <summary>
    ''' In this single-row form each ring has one groove, an arc whose ends sit
    ''' dblBallBearingBottomOffset in from both faces, so the groove is symmetric about
    ''' mid-thickness.
    ''' </summary>
    Public Sub CreateBC(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, _
                        ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double, _
                        ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double, _
                        ByVal dblBallDiameter As Double, ByVal bisFullDetailed As Boolean, _
                        ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        'This profile uses an outside and inside profile.

        '************************************
        'CONSTRUCT
        'Variable Declarations ------------------------------------------------
        Dim dblBallBearingOutsideDiameter As Double
        Dim dblBallBearingBottomOffset As Double
        Dim dblBallBearingIntersection As Double

        Dim SpinData As tSpinShapeData

        Dim ProfileObj As Object
        Dim PathObj As Object

        'Ring Dimensions ------------------------------------------------------
        dblBallBearingOutsideDiameter = _
            (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        ' dblBallBearingOutsideDiameter is the mean of the two raceway diameters, the circle the
        ' ball centres lie on: 40 and 60 give 50.
        dblBallBearingBottomOffset = _
            GetBallBearingBottomOffset(dblBallDiameter, _
            dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter, dblThickness, False)
        dblBallBearingIntersection = _
            GetBallBearingIntersection(dblBallDiameter, _
            dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter)

        'Inside Ring ----------------------------------------------------------
        'Variable Declarations
        Dim lNumberOfBalls As Long

        'Create Shape
        SpinData = AddSpinShape(Parent)

        'Shape Name
        SpinData.cPart.Shape.Name = "Inside Ring"

        PathObj = SpinData.objPath
        ProfileObj = SpinData.cPart.Shape

        'Path
        PathObj.SetStartPoint((dblBoreDiameter / 2), 0)
        PathObj.AddLineTo((dblBoreDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), _
            dblThickness - dblBallBearingBottomOffset)
        ' The chord runs from thickness minus offset down to offset, so its length is dblThickness
        ' - 2 * offset. The offset must stay below half the thickness, or the ratio becomes
        ' Infinity or negative. Both rings trace their groove downward, so the opposite signs here
        ' and at the outside ring are what make the two grooves bow to opposite sides.
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2), _
            dblBallBearingBottomOffset, _
            -(dblBallBearingIntersection / (dblThickness - (dblBallBearingBottomOffset * 2))))
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), 0)
        PathObj.AddLineTo((dblBoreDiameter / 2), 0)

        ' Fillet indices refer to the path built above, in order, so adding or removing a segment
        ' changes which corner gets rounded.
        PathObj.AddFilletAt(1, dblBlendRadius)
        PathObj.AddFilletAt(3, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Outside Ring ---------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        'Shape Name
        SpinData.cPart.Shape.Name = "Outside Ring"

        PathObj = SpinData.objPath
        ProfileObj = SpinData.cPart.Shape

        'Path
        PathObj.SetStartPoint((dblOutsideRingInnerDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), _
            dblThickness - dblBallBearingBottomOffset)
        ' The ratio is positive here, opposite to the inside ring, for the same downward chord.
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2), _
            dblBallBearingBottomOffset, _
            (dblBallBearingIntersection / (dblThickness - (dblBallBearingBottomOffset * 2))))
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), 0)

        PathObj.AddFilletAt(2, dblBlendRadius)
        PathObj.AddFilletAt(4, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Create Balls if Requested-------------------------------------------
        If Not bisFullDetailed Then

            'Do nothing

        Else

            'Create Ball Bearings
            If Not iBallNumber < 4 Then
                'Use Defined Value
                lNumberOfBalls = iBallNumber

            Else
                'Use Calculated Value
                lNumberOfBalls = GetBallBearingCount(dblBallDiameter, dblBallBearingOutsideDiameter)

            End If

            ' lNumberOfBalls is iBallNumber only when that is 4 or more. Values 0 to 3 and
            ' negative values fall back to GetBallBearingCount. Balls go in a single row centred
            ' on mid-thickness.
            CreateBallBearings(Parent, lNumberOfBalls, dblBallDiameter, dblBallBearingOutsideDiameter, dblThickness, iParentType)

        End If

        DestructSpinShapeData(SpinData)

        Exit Sub

    End Sub

    ''' <summary>
    ''' In this form each ring has one open shoulder. The inside ring's groove is a single arc from
    ''' dblBallBearingBottomOffset up to mid-height, then steps back by dblBallBearingIntersection
    ''' to the top face. The outside ring mirrors this, stepped at the bottom face.
    ''' </summary>
    Public Sub CreateBA(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, _
                        ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double, _
                        ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double, _
                        ByVal dblBallDiameter As Double, ByVal dblBlendRadius2 As Double, _
                        ByVal dblAngularDimension As Double, ByVal bisFullDetailed As Boolean, _
                        ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        '************************************
        'CONSTRUCT
        'Variable Declarations ------------------------------------------------
        Dim dblBallBearingOutsideDiameter As Double
        Dim dblBallBearingBottomOffset As Double
        Dim dblBallBearingIntersection As Double

        Dim SpinData As tSpinShapeData

        Dim PathObj As Object

        'Ring Dimensions ------------------------------------------------------
        dblBallBearingOutsideDiameter = _
            (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        dblBallBearingBottomOffset = _
            GetBallBearingBottomOffset(dblBallDiameter, dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter, dblThickness, False)
        dblBallBearingIntersection = _
            GetBallBearingIntersection(dblBallDiameter, dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter)

        'Insert Bend Radius Eccentricity
        Dim dblBendRadiusEccentricity As Double

        ' The arc spans only half the groove, from the bottom offset to mid-height, so the ratio
        ' is built from half the thickness less the offset.
        dblBendRadiusEccentricity = _
            GetEllipticalRatio(dblBallBearingIntersection, (dblThickness / 2) - dblBallBearingBottomOffset)

        'Inside Ring ----------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        PathObj = SpinData.objPath

        'Path
        PathObj.SetStartPoint((dblBoreDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblBallBearingBottomOffset)
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2) - dblBallBearingIntersection, _
            (dblThickness / 2), dblBendRadiusEccentricity)
        ' This line is vertical at the groove's deepest x, so the upper half of the inside ring is
        ' thinner by dblBallBearingIntersection.
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2) - dblBallBearingIntersection, dblThickness)
        PathObj.AddLineTo((dblBoreDiameter / 2), dblThickness)

        'Add Square Corner
        PathObj.AddLineTo((dblBoreDiameter / 2), 0)

        'Insert Fillet
        PathObj.AddFilletAt(1, dblBlendRadius)
        PathObj.AddFilletAt(7, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Outside Ring ---------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        PathObj = SpinData.objPath

        'Path
        PathObj.SetStartPoint((dblOutsideRingInnerDiameter / 2) + dblBallBearingIntersection, 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness - dblBallBearingBottomOffset)
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2) + dblBallBearingIntersection, _
            (dblThickness / 2), dblBendRadiusEccentricity)
        ' The start point is already stepped out by dblBallBearingIntersection, and this line
        ' returns to it.
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2) + dblBallBearingIntersection, 0)

        'Insert Fillet
        PathObj.AddFilletAt(2, dblBlendRadius2)
        ' The corner at index 2 takes dblBlendRadius2, while the others use dblBlendRadius.
        PathObj.AddFilletAt(4, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Create Balls if Requested-------------------------------------------
        If Not bisFullDetailed Then

            'Do nothing

        Else

            'Variable Declarations
            Dim lNumberOfBalls As Long

            'Create Ball Bearings
            If Not iBallNumber < 4 Then
                'Use Defined Value
                lNumberOfBalls = iBallNumber

            Else
                'Use Calculated Value
                lNumberOfBalls = GetBallBearingCount(dblBallDiameter, dblBallBearingOutsideDiameter)

            End If

            CreateBallBearings(Parent, lNumberOfBalls, dblBallDiameter, dblBallBearingOutsideDiameter, dblThickness, iParentType)

        End If

        DestructSpinShapeData(SpinData)

        Exit Sub

    End Sub

    ''' <summary>
    ''' As in the one-shoulder form, but the inside ring is built as two separate shapes that meet
    ''' at mid-thickness, each carrying one half of the groove. The outside ring keeps a full
    ''' symmetric groove.
    ''' </summary>
    Public Sub CreateBZ(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, _
                        ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double, _
                        ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double, _
                        ByVal dblBallDiameter As Double, _
                        ByVal dblAngularDimension As Double, ByVal bisFullDetailed As Boolean, _
                        ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        '************************************************************************
        'BEARING CONSTRUCT
        'Variable Declarations ------------------------------------------------
        Dim dblBallBearingOutsideDiameter As Double
        Dim dblBallBearingBottomOffset As Double
        Dim dblBallBearingIntersection As Double

        Dim SpinData As tSpinShapeData

        Dim Position As ICAOCommon.ICPosition
        Dim PathObj As Object

        'Ring Dimensions ------------------------------------------------------
        dblBallBearingOutsideDiameter = _
            (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        dblBallBearingBottomOffset = _
            GetBallBearingBottomOffset(dblBallDiameter, dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter, dblThickness, False)
        dblBallBearingIntersection = _
            GetBallBearingIntersection(dblBallDiameter, dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter)

        'Insert Bend Radius Eccentricity
        Dim dblBendRadiusEccentricity As Double

        dblBendRadiusEccentricity = _
            GetEllipticalRatio(dblBallBearingIntersection, (dblThickness / 2) - dblBallBearingBottomOffset)

        'Inside Ring ----------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        PathObj = SpinData.objPath

        'Path
        PathObj.SetStartPoint((dblBoreDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblBallBearingBottomOffset)
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2) - dblBallBearingIntersection, _
            (dblThickness / 2), dblBendRadiusEccentricity)
        ' The lower half's top face lies at dblThickness / 2, and the upper half starts on the
        ' same line, so the two shapes share that face.
        PathObj.AddLineTo((dblBoreDiameter / 2), (dblThickness / 2))
        PathObj.AddLineTo((dblBoreDiameter / 2), 0)

        PathObj.AddFilletAt(1, dblBlendRadius)
        ' The corners on the split face use half the blend radius, here and in the upper half.
        PathObj.AddFilletAt(6, (dblBlendRadius / 2))

        'Close Shape
        UpdateSpinShape(SpinData)

        'Create Shape
        SpinData = AddSpinShape(Parent)

        PathObj = SpinData.objPath

        'Path
        PathObj.SetStartPoint((dblBoreDiameter / 2), (dblThickness / 2))
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2) - dblBallBearingIntersection, _
            (dblThickness / 2))
        ' This uses the same ratio as the lower half's arc, mirroring it about mid-thickness.
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2), _
            dblThickness - dblBallBearingBottomOffset, _
            dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblBoreDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblBoreDiameter / 2), (dblThickness / 2))

        PathObj.AddFilletAt(1, (dblBlendRadius / 2))
        PathObj.AddFilletAt(6, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'OUTSIDE RING -------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        PathObj = SpinData.objPath

        'Path
        PathObj.SetStartPoint((dblOutsideRingInnerDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness - dblBallBearingBottomOffset)
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2), dblBallBearingBottomOffset, _
            dblBallBearingIntersection / (dblThickness - (2 * dblBallBearingBottomOffset)))
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), 0)

        PathObj.AddFilletAt(2, dblBlendRadius)
        PathObj.AddFilletAt(4, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Create Balls if Requested-------------------------------------------
        If Not bisFullDetailed Then

            'Do nothing

        Else

            'Variable Declarations
            Dim lNumberOfBalls As Long

            'Create Ball Bearings
            If Not iBallNumber < 4 Then
                'Use Defined Value
                lNumberOfBalls = iBallNumber

            Else
                'Use Calculated Value
                lNumberOfBalls = GetBallBearingCount(dblBallDiameter, dblBallBearingOutsideDiameter)

            End If

            CreateBallBearings(Parent, lNumberOfBalls, dblBallDiameter, dblBallBearingOutsideDiameter, dblThickness, iParentType)

        End If

        'CLEANUP
        'Release CAD Variables
        Position = Nothing

        DestructSpinShapeData(SpinData)

        Exit Sub

    End Sub

    ''' <summary>
    ''' In this double-groove form both rings get two groove arcs separated by a land
    ''' dblBallBearingBottomOffset tall at mid-thickness, and balls go in two rows through
    ''' CreateBallBearingsNew.
    ''' </summary>
    Public Sub CreateBK(ByVal Parent As Object, _
                            ByVal dblBoreDiameter As Double, _
                            ByVal dblOutsideDiameter As Double, _
                            ByVal dblThickness As Double, _
                            ByVal dblInsideRingOuterDiameter As Double, _
                            ByVal dblOutsideRingInnerDiameter As Double, _
                            ByVal dblBlendRadius As Double, _
                            ByVal dblBallDiameter As Double, _
                            ByVal bisFullDetailed As Boolean, _
                            ByVal iParentType As Integer, _
                            ByVal iBallNumber As Integer _
                        )

        '************************************
        'CONSTRUCT

        'Variable Declarations ------------------------------------------------
        Dim dblBallBearingOutsideDiameter As Double
        Dim dblBallBearingBottomOffset As Double
        Dim dblBallBearingIntersection As Double

        Dim SpinData As tSpinShapeData

        Dim PathObj As Object

        'Reset dimensions because of uncertainty about parameter definitions
        Dim dblMeanDiameter As Double = (dblOutsideDiameter + dblBoreDiameter) / 2
        ' Ball and raceway sizes come only from the bore and outside diameter, and the
        ' dblInsideRingOuterDiameter, dblOutsideRingInnerDiameter and dblBallDiameter passed in
        ' are overwritten. Example: bore 50 and outside 100 give mean 75, ball 14, and raceways
        ' 66.6 and 83.4.
        Dim dblNewBallDiameter As Double = 0.28 * (dblOutsideDiameter - dblBoreDiameter)
        ' The raceways sit 0.6 ball diameters apart radially (8.4 for a 14 ball), so each groove
        ' has to take 0.2 of the ball (2.8).
        Dim dblNewOutsideRingInnerDiameter As Double = dblMeanDiameter + 0.6 * dblNewBallDiameter
        Dim dblNewInsideRingOuterDiameter As Double = dblMeanDiameter - 0.6 * dblNewBallDiameter

        'Ring Dimensions ------------------------------------------------------
        dblInsideRingOuterDiameter = dblNewInsideRingOuterDiameter
        dblOutsideRingInnerDiameter = dblNewOutsideRingInnerDiameter

        ' The mean of the recomputed raceways equals dblMeanDiameter, since they are placed
        ' symmetrically about it.
        dblBallBearingOutsideDiameter = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2

        dblBallDiameter = dblNewBallDiameter

        ' True is passed here only, while the other forms pass False.
        dblBallBearingBottomOffset = GetBallBearingBottomOffset(dblBallDiameter, dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter, dblThickness, True)
        dblBallBearingIntersection = GetBallBearingIntersection(dblBallDiameter, dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter)

        'Insert Bend Radius Eccentricity
        Dim dblBendRadiusEccentricity As Double

        ' Each arc runs from the bottom offset to dblThickness / 2 - offset / 2, a chord of
        ' dblThickness / 2 - 1.5 * offset, which is the divisor here. Thickness 20 and offset 4
        ' give a chord of 4. The offset must stay below a third of the thickness or the divisor
        ' reaches zero.
        dblBendRadiusEccentricity = _
            dblBallBearingIntersection / ((dblThickness / 2) - (dblBallBearingBottomOffset * 1.5))

        'Inside Ring ----------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        PathObj = SpinData.objPath

        'Path
        PathObj.SetStartPoint((dblBoreDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblBallBearingBottomOffset)
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2), (dblThickness / 2) - (dblBallBearingBottomOffset / 2), dblBendRadiusEccentricity)
        ' This straight land, dblBallBearingBottomOffset tall, sits between the two grooves and is
        ' centred on mid-thickness.
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), (dblThickness / 2) + (dblBallBearingBottomOffset / 2))
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2), dblThickness - dblBallBearingBottomOffset, dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblBoreDiameter / 2), dblThickness)

        'Add Square Corner
        PathObj.AddLineTo((dblBoreDiameter / 2), 0)

        'Insert Fillet
        PathObj.AddFilletAt(1, dblBlendRadius)
        PathObj.AddFilletAt(9, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Outside Ring ---------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        PathObj = SpinData.objPath

        'Path
        PathObj.SetStartPoint((dblOutsideRingInnerDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness - dblBallBearingBottomOffset)
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2), (dblThickness / 2) + (dblBallBearingBottomOffset / 2), dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), (dblThickness / 2) - (dblBallBearingBottomOffset / 2))
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2), dblBallBearingBottomOffset, dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), 0)

        'Insert Fillet
        PathObj.AddFilletAt(2, dblBlendRadius)
        PathObj.AddFilletAt(4, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Create Balls if Requested-------------------------------------------
        If Not bisFullDetailed Then

            'Do nothing

        Else

            'Variable Declarations
            Dim lNumberOfBalls As Long

            'Create Ball Bearings
            If Not iBallNumber < 4 Then
                'Use Defined Value
                lNumberOfBalls = iBallNumber

            Else
                'Use Calculated Value
                lNumberOfBalls = GetBallBearingCount(dblBallDiameter, dblBallBearingOutsideDiameter)

            End If

            ' dblBallBearingBottomOffset is passed so the two rows are centred on the two groove
            ' chords.
            CreateBallBearingsNew(Parent, lNumberOfBalls, dblBallDiameter, dblBallBearingOutsideDiameter, dblThickness, iParentType, True, dblBallBearingBottomOffset)

        End If

        'CLEANUP
        'Release CAD Variables
        DestructSpinShapeData(SpinData)

        Exit Sub

    End Sub

    ''' <summary>
    ''' In this double-row form the inside ring has one wide channel dblBallBearingBottomOffset
    ''' deep. The outside ring has a ridge of that depth at mid-thickness between two arc
    ''' transitions.
    ''' </summary>
    Public Sub CreateBG(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, _
                        ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double, _
                        ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double, _
                        ByVal dblBallDiameter As Double, ByVal dblAngularDimension As Double, _
                        ByVal bisFullDetailed As Boolean, ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        '************************************
        'CONSTRUCT
        'Variable Declarations ------------------------------------------------
        Dim dblBallBearingOutsideDiameter As Double
        Dim dblBallBearingBottomOffset As Double
        Dim dblBallBearingBallTripletOffset As Double

        Dim dblInsideRingHalfTotalProfile As Double

        Dim SpinData As tSpinShapeData

        Dim PathObj As Object

        'Ring Dimensions ------------------------------------------------------
        dblBallBearingOutsideDiameter = _
            (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        ' This is the radial room the ball lacks between the raceways. Inside ring outer 60,
        ' outside ring inner 80 and ball 12 give 30 - (40 - 12) = 2.
        dblBallBearingBottomOffset = dblInsideRingOuterDiameter / 2 - ((dblOutsideRingInnerDiameter / 2) - dblBallDiameter)
        ' This is the half-width of a chord cut from a ball circle of radius D/2 at depth offset:
        ' ball 12 and offset 2 give (36 - 16) ^ 0.5 ≈ 4.47. An offset outside 0 to the ball
        ' diameter makes the difference negative, and ^ 0.5 then returns NaN.
        dblBallBearingBallTripletOffset = (dblBallDiameter / 2) ^ 2 - (dblBallDiameter / 2 - dblBallBearingBottomOffset) ^ 2

        dblBallBearingBallTripletOffset = dblBallBearingBallTripletOffset ^ 0.5
        ' The thickness left after two transitions of two chord half-widths each is shared by
        ' three lands. Thickness 30 gives (30 - 17.89) / 3 ≈ 4.04. dblThickness must exceed four
        ' times the chord half-width.
        dblInsideRingHalfTotalProfile = (dblThickness - dblBallBearingBallTripletOffset * 4) / 3

        'Inside Ring ----------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        'Path
        PathObj = SpinData.objPath

        'Insert Bend Radius Eccentricity
        Dim dblBendRadiusEccentricity As Double

        dblBendRadiusEccentricity = _
            GetEllipticalRatio(dblBallBearingBottomOffset, dblBallBearingBallTripletOffset)

        PathObj.SetStartPoint((dblBoreDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblInsideRingHalfTotalProfile)  'Vertical Line
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2) - dblBallBearingBottomOffset, _
            dblInsideRingHalfTotalProfile + dblBallBearingBallTripletOffset, dblBendRadiusEccentricity)        'Ellipse
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2) - dblBallBearingBottomOffset, _
            dblThickness - (dblInsideRingHalfTotalProfile + dblBallBearingBallTripletOffset))  'Vertical Line
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2), _
            dblThickness - (dblInsideRingHalfTotalProfile), dblBendRadiusEccentricity)      'Ellipse
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblBoreDiameter / 2), dblThickness)

        'Add Square Corner
        PathObj.AddLineTo((dblBoreDiameter / 2), 0)

        'Insert Fillet
        PathObj.AddFilletAt(1, dblBlendRadius)
        PathObj.AddFilletAt(9, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Outside Ring ---------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        'Path
        PathObj = SpinData.objPath

        PathObj.SetStartPoint((dblOutsideRingInnerDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness)
        ' The ridge occupies dblThickness / 2 plus or minus half a land, with a transition one
        ' chord half-width tall on each side.
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness / 2 + dblInsideRingHalfTotalProfile / 2 + dblBallBearingBallTripletOffset)
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2) - dblBallBearingBottomOffset, dblThickness / 2 + dblInsideRingHalfTotalProfile / 2, dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2) - dblBallBearingBottomOffset, dblThickness / 2 - dblInsideRingHalfTotalProfile / 2)
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2), dblThickness / 2 - dblInsideRingHalfTotalProfile / 2 - dblBallBearingBallTripletOffset, dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), 0)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Create Balls if Requested-------------------------------------------
        If Not bisFullDetailed Then

            'Do nothing

        Else

            'Variable Declarations
            Dim lNumberOfBalls As Long

            'Create Ball Bearings
            If Not iBallNumber < 4 Then
                'Use Defined Value
                lNumberOfBalls = iBallNumber

            Else
                'Use Calculated Value
                lNumberOfBalls = GetBallBearingCount(dblBallDiameter, dblBallBearingOutsideDiameter)

            End If

            ' Ball centres sit half a ball inside the outside ring's inner radius. The offset
            ' splits the thickness into three equal gaps around two balls, so thickness 30 and
            ' ball 12 put the rows at 2–14 and 16–28.
            CreateBallBearings(Parent, lNumberOfBalls, dblBallDiameter, (dblOutsideRingInnerDiameter - (dblBallDiameter)), _
                dblThickness, iParentType, True, ((dblThickness - (2 * dblBallDiameter)) / 3))

        End If

        'Release CAD Variables
        DestructSpinShapeData(SpinData)

        Exit Sub

    End Sub

    ''' <summary>
    ''' This two-row form has two grooves in the inside ring and a single arc across the whole
    ''' outside ring face.
    ''' </summary>
    Public Sub CreateBS(ByVal Parent As Object, ByVal dblBoreDiameter As Double, ByVal dblOutsideDiameter As Double, _
                        ByVal dblThickness As Double, ByVal dblInsideRingOuterDiameter As Double, _
                        ByVal dblOutsideRingInnerDiameter As Double, ByVal dblBlendRadius As Double, _
                        ByVal dblBallDiameter As Double, ByVal bisFullDetailed As Boolean, _
                        ByVal iParentType As Integer, ByVal iBallNumber As Integer)

        '************************************
        'CONSTRUCT
        'Variable Declarations ------------------------------------------------
        Dim dblBallBearingOutsideDiameter As Double
        Dim dblBallBearingBottomOffset As Double
        Dim dblBallBearingBallTripletOffset As Double
        Dim dblBallBearingIntersection As Double
        Dim dblOutsideRingArcRadius As Double

        Dim dblInsideRingHalfTotalProfile As Double

        Dim SpinData As tSpinShapeData

        Dim PathObj As Object

        'Ring Dimensions ------------------------------------------------------
        dblBallBearingOutsideDiameter = (dblInsideRingOuterDiameter + dblOutsideRingInnerDiameter) / 2
        ' This is the half-width of the groove chord where the ball circle meets the inside
        ' raceway. The ball radius must be at least half the radial gap, or ^ 0.5 yields NaN.
        ' Example: raceways 60 and 76 with ball 10 give pitch 68, (25 - 16) ^ 0.5 = 3, and offset
        ' 2.
        dblBallBearingBallTripletOffset = (dblBallDiameter / 2) ^ 2 - (dblBallBearingOutsideDiameter / 2 - dblInsideRingOuterDiameter / 2) ^ 2
        dblBallBearingBallTripletOffset = dblBallBearingBallTripletOffset ^ 0.5
        dblBallBearingBottomOffset = dblBallDiameter / 2 - dblBallBearingBallTripletOffset

        dblBallBearingIntersection = GetBallBearingIntersection(dblBallDiameter, dblBallBearingOutsideDiameter, _
            dblInsideRingOuterDiameter)
        ' Thickness 20 and offset 2 give 7.
        dblInsideRingHalfTotalProfile = (dblThickness - dblBallBearingBottomOffset * 3) / 2

        'Inside Ring ----------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        'Path
        PathObj = SpinData.objPath

        'Insert Bend Radius Eccentricity
        Dim dblBendRadiusEccentricity As Double

        dblBendRadiusEccentricity = _
            dblBallBearingIntersection / dblInsideRingHalfTotalProfile

        PathObj.SetStartPoint((dblBoreDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), 0)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblBallBearingBottomOffset)
        ' Each inside groove has a chord of twice the half-width (6 in the example) starting at
        ' the bottom offset, and the second groove mirrors it from the top.
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2), _
            dblBallBearingBottomOffset + dblBallBearingBallTripletOffset * 2, dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblThickness - (dblBallBearingBottomOffset + dblBallBearingBallTripletOffset * 2))
        PathObj.AddArcTo((dblInsideRingOuterDiameter / 2), dblThickness - (dblBallBearingBottomOffset), dblBendRadiusEccentricity)
        PathObj.AddLineTo((dblInsideRingOuterDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblBoreDiameter / 2), dblThickness)

        'Add Square Corner
        PathObj.AddLineTo((dblBoreDiameter / 2), 0)

        'Insert Fillet
        PathObj.AddFilletAt(1, dblBlendRadius)
        PathObj.AddFilletAt(9, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Outside Ring ---------------------------------------------------------
        'Create Shape
        SpinData = AddSpinShape(Parent)

        'Path
        PathObj = SpinData.objPath

        'Insert Bend Radius Eccentricity
        dblOutsideRingArcRadius = ((dblOutsideRingInnerDiameter / 2) ^ 2 + (dblThickness / 2) ^ 2) ^ 0.5
        ' dblOutsideRingArcRadius is the distance from the axis point at mid-thickness to the
        ' raceway corner, so the outside arc lies on a sphere about the bearing centre. Radius 40
        ' and thickness 30 give ≈ 42.72. dblBallBearingBallTripletOffset is reused here for the
        ' arc depth (≈ 2.72), while the inside ring was drawn with its earlier value.
        dblBallBearingBallTripletOffset = dblOutsideRingArcRadius - (dblOutsideRingInnerDiameter / 2)

        ' This is depth over the full-thickness chord, ≈ 0.091 in the example.
        dblBendRadiusEccentricity = dblBallBearingBallTripletOffset / dblThickness

        PathObj.SetStartPoint((dblOutsideRingInnerDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), 0)
        PathObj.AddLineTo((dblOutsideDiameter / 2), dblThickness)
        PathObj.AddLineTo((dblOutsideRingInnerDiameter / 2), dblThickness)
        ' One arc from the top face to the bottom face replaces the groove and ends at the start
        ' point.
        PathObj.AddArcTo((dblOutsideRingInnerDiameter / 2), _
            0, dblBendRadiusEccentricity)

        'Insert Fillet
        PathObj.AddFilletAt(2, dblBlendRadius)
        PathObj.AddFilletAt(4, dblBlendRadius)

        'Close Shape
        UpdateSpinShape(SpinData)

        'Create Balls if Requested-------------------------------------------
        If Not bisFullDetailed Then

            'Do nothing

        Else

            'Variable Declarations
            Dim lNumberOfBalls As Long

            'Create Ball Bearings
            If Not iBallNumber < 4 Then
                'Use Defined Value
                lNumberOfBalls = iBallNumber

            Else
                'Use Calculated Value
                lNumberOfBalls = GetBallBearingCount(dblBallDiameter, dblBallBearingOutsideDiameter)

            End If

            ' With dblOffset left at 0, the first row starts at the bottom face and the second
            ' ends at the top face.
            CreateBallBearings(Parent, lNumberOfBalls, dblBallDiameter, (dblBallBearingOutsideDiameter), _
                dblThickness, iParentType, True)

        End If

        'Release CAD Variables
        DestructSpinShapeData(SpinData)

        Exit Sub

    End Sub

#Region "CreateBallBearings Functions"

    ''' <summary>
    ''' This builds a "Balls" shape under Parent holding one sphere spun from a half-circle, then
    ''' Number - 1 copies spaced evenly on a circle of diameter BearingDiameter. With bDoubleRow it
    ''' adds a second row from copies of the first. A Number of 1 leaves only the original ball.
    ''' </summary>
    Private Sub CreateBallBearings(ByVal Parent As Object, ByVal Number _
                                          As Long, ByVal BallDiameter As _
                                          Double, ByVal BearingDiameter _
                                          As Double, ByVal Thickness As _
                                          Double, ByVal iParentType _
                                          As Integer, _
                                          Optional ByVal bDoubleRow As Boolean = False, _
                                          Optional ByVal dblOffset As Double = 0, _
                                          Optional ByVal bShiftAngle As Boolean = False)

        'Shows a way to create a shape from another shape.
        'Inputs: Number - A shape value.
        '        BallDiameter - A shape value.
        '        BearingDiameter - A shape value.
        '        Thickness - A shape value.

        On Error GoTo ErrorHandler

        '******************declarations******************
        Dim BalShapes As ICAOCommon.ICShape
        Dim BalHistory As Object

        Dim Shape As ICAOCommon.ICShape
        Dim Position As ICAOCommon.ICPosition

        Dim NewShape As ICAOCommon.ICShape
        Dim NewPos As ICAOCommon.ICPosition

        Dim BearHistory As Object
        Dim BearProf As Object
        Dim BearPath As Object

        Dim dblDegreeDivision As Double
        Dim dblDegreeScale As Double
        Dim dblExtrudeDistance As Double
        Dim dblRotationAngle As Double

        Dim dr() As Object = Nothing

        Dim lCtrSingleRow As Long 'Counter variable
        Dim lCtrDoubleRow As Long 'Counter variable

        'Get a history object.
        BalHistory = GetShapeHistory(Parent)

        ' Balls goes into the solids list when iParentType is 0 and into the shell list for any
        ' other value.
        Dim Balls As Object

        'Create a shape in the history.
        If iParentType = 0 Then
            'Use the Solids shape list
            Balls = BalHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSOLIDS).Add
        Else
            'Use the Shell shape list
            Balls = BalHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSHELL).Add
        End If


        'Turn off the size boxes.
        Dim p As Object


        p = New ICAOCommon.ICPosition
        p.Shape = Balls
        p.Zero(ICAOCommon.ICPosition.ICZeroParameters.Zero_ICS)
        p.SetShapePosition()
        TurnOffSizeboxHandles(Balls)

        'Get the history of the shape
        Balls.Name = "Balls"

        BalHistory = GetShapeHistory(Balls)

        ' Create a shape in the history
        BalShapes = New ICAOCommon.ICShape
        BalShapes.Shape = BalHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSOLIDS).Add

        'Name the new shape so we can get it later.
        BalShapes.Shape.Name = "Balls"
        'Give the shape a position.
        Position = BalShapes.Position
        'Zero the position.
        Position.Zero(ICAOCommon.ICPosition.ICZeroParameters.Zero_ICS)
        If bDoubleRow Then
            ' The ball profile runs from 0 to BallDiameter, so PosZ is where the ball begins, not
            ' its centre. In a double row dblOffset is the gap below the first row.
            Position.PosZ = dblOffset
        Else
            ' This centres a single row on mid-thickness: thickness 20 and ball 10 give 5, so the
            ' ball spans 5 to 15.
            Position.PosZ = Thickness / 2 - BallDiameter / 2
        End If
        'Put the shape at the position we just set.
        Position.SetShapePosition()

        'Get the history of the shape
        NewShape = New ICAOCommon.ICShape

        BearHistory = BalShapes.History
        NewShape.Shape = BearHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeCOMPONENTS).Add
        NewPos = NewShape.Position

        'Zero out the new position
        NewPos.Zero(ICAOCommon.ICPosition.ICZeroParameters.Zero_ICS)
        'Set the new posistion 
        NewPos.SetShapePosition()

        'Return the Profile object of the component.
        BearProf = NewShape.Component(15, True).Profile

        BearPath = BearProf.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCOMPONENT_PROFILELINE).Add
        BearPath.SetStartPoint(0, 0)
        BearPath.AddLineTo(0, BallDiameter * 1)
        ' The third AddArcTo argument acts as bulge depth over chord length. Here 0.5 on a chord
        ' of BallDiameter gives a semicircle, which the spin turns into a sphere. The ring grooves
        ' pass depth divided by chord in the same slot.
        BearPath.AddArcTo(0, 0, 0.5)

        'Create the shape with this information.
        NewShape.Shape.Update()
        'Reset the size box to fit the new round object.
        NewShape.Shape.ResetSizeBox()

        '*****************create balls*******************
        'Find how many degrees each repetition will have.

        If bDoubleRow Then

            ' The upper bound is inclusive, so slots 0 to Number exist. Slot 0 stays empty, slot 1
            ' holds the original and slots 2 to Number hold its copies.
            ReDim dr(Number)

            dr(1) = BalShapes.Shape

        End If

        ' The angle step is in radians: 12 balls give π/6 (30°).
        dblDegreeDivision = (Math.PI * 2) / Number
        'Creates a loop to repeat X amount of times
        For lCtrSingleRow = 1 To Number - 1

            ' The original counts as ball 0 at angle 0, so the loop makes only Number - 1 copies.
            Debug.Print("Single Row " & CStr(lCtrSingleRow) & " of " & CStr(Number))

            'Find the current degree of rotation.
            dblDegreeScale = lCtrSingleRow * dblDegreeDivision
            'Find the rectangular coordinates of X and Y based upon the
            '   for the bearing nuts.
            dblExtrudeDistance = Math.Cos(dblDegreeScale) * (BearingDiameter / 2)
            dblRotationAngle = Math.Sin(dblDegreeScale) * (BearingDiameter / 2)

            'Copy the original object and put it in a new one.
            NewShape = New ICAOCommon.ICShape
            NewShape.Shape = BalShapes.Shape.Copy(True)
            NewPos = New ICAOCommon.ICPosition
            NewPos = NewShape.Position
            'Change the position so each one is on the screw point.
            NewPos.PosX = NewPos.PosX + dblExtrudeDistance
            NewPos.PosY = NewPos.PosY + dblRotationAngle
            'Set the new position for the new object.
            NewPos.SetShapePosition()

            If bDoubleRow Then
                dr(lCtrSingleRow + 1) = NewShape.Shape
            End If

        Next

        ' The original is moved out to the pitch radius only after all copies exist. The copies
        ' add their X/Y offset to the position they carry, so moving the original first would add
        ' the radius twice if that position is inherited.
        Position = BalShapes.Position
        Position.PosX = Position.PosX + BearingDiameter / 2
        Position.SetShapePosition()

        If bDoubleRow Then

            'Creates a loop to repeat X amount of times
            For lCtrDoubleRow = 1 To Number

                ' Position is rebound to each new copy, and X, Y and Z are then set outright, so
                ' any position the copy carried is replaced.
                Position.Shape = dr(lCtrDoubleRow).Copy(True)
                ' This mirrors the first row, so the gap above the second row equals the dblOffset
                ' below the first.
                Position.PosZ = (Thickness - (dblOffset + BallDiameter * 1))

                'Find the current degree of rotation.
                If bShiftAngle Then
                    ' With the half-step shift, each second-row ball lands midway between two
                    ' first-row balls.
                    dblDegreeScale = (lCtrDoubleRow - 1) * dblDegreeDivision + (dblDegreeDivision / 2)

                Else
                    ' Without the shift, i times the step covers the same angles as the first row
                    ' (i = Number gives 2π, that is 0), so each second-row ball sits straight
                    ' above a first-row ball.
                    dblDegreeScale = lCtrDoubleRow * dblDegreeDivision
                End If

                'Find the rectangular coordinates of X and Y based upon the
                '   for the bearing nuts.
                dblExtrudeDistance = Math.Cos(dblDegreeScale) * (BearingDiameter / 2)
                dblRotationAngle = Math.Sin(dblDegreeScale) * (BearingDiameter / 2)

                Position.PosX = dblExtrudeDistance
                Position.PosY = dblRotationAngle
                'Set the new position for the new object.
                Position.SetShapePosition()

                Debug.Print("Double Row " & CStr(lCtrDoubleRow) & " of " & CStr(Number))

            Next lCtrDoubleRow

        End If

        BalShapes = Nothing
        Shape = Nothing
        Position = Nothing
        NewShape = Nothing
        NewPos = Nothing

        Exit Sub

' Any runtime error jumps here and the sub returns without raising, and balls already created stay
' in the model.
ErrorHandler:

        'Unable to complete function. Usually an indication that the feature has corrupted geometry parameters.
        'Program should have behaved correctly with GIGO (Garbage in Garbage out) layout but it didn't.

    End Sub

    ''' <summary>
    ''' The layout matches CreateBallBearings, except that the sphere is centred on its shape origin
    ''' and the double-row heights are the groove centres of the two-groove profile.
    ''' </summary>
    Private Sub CreateBallBearingsNew(ByVal Parent As Object, ByVal Number _
                                  As Long, ByVal BallDiameter As Double, ByVal BearingDiameter _
                                  As Double, ByVal Thickness As Double, ByVal iParentType _
                                  As Integer, Optional ByVal bDoubleRow As Boolean = False, _
                                  Optional ByVal dblOffset As Double = 0, _
                                  Optional ByVal bShiftAngle As Boolean = False)

        'Shows a way to create a shape from another shape.
        'Inputs: Number - A shape value.
        '        BallDiameter - A shape value.
        '        BearingDiameter - A shape value.
        '        Thickness - A shape value.

        On Error GoTo ErrorHandler

        '******************declarations******************
        Dim BalShapes As ICAOCommon.ICShape
        Dim BalHistory As Object

        Dim Shape As ICAOCommon.ICShape
        Dim Position As ICAOCommon.ICPosition

        Dim NewShape As ICAOCommon.ICShape
        Dim NewPos As ICAOCommon.ICPosition

        Dim BearHistory As Object
        Dim BearProf As Object
        Dim BearPath As Object

        Dim dblDegreeDivision As Double
        Dim dblDegreeScale As Double
        Dim dblExtrudeDistance As Double
        Dim dblRotationAngle As Double

        Dim dr() As Object = Nothing

        Dim lCtrSingleRow As Long 'Counter variable
        Dim lCtrDoubleRow As Long 'Counter variable

        'Get a history object.
        BalHistory = GetShapeHistory(Parent)

        Dim Balls As Object

        'Create a shape in the history.
        If iParentType = 0 Then
            'Use the Solids shape list
            Balls = BalHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSOLIDS).Add
        Else
            'Use the Shell shape list
            Balls = BalHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSHELL).Add
        End If


        'Turn off the size boxes.
        Dim p As Object


        p = New ICAOCommon.ICPosition
        p.Shape = Balls
        p.Zero(ICAOCommon.ICPosition.ICZeroParameters.Zero_ICS)
        p.SetShapePosition()
        TurnOffSizeboxHandles(Balls)

        'Get the history of the shape
        Balls.Name = "Balls"

        BalHistory = GetShapeHistory(Balls)

        ' Create a shape in the history
        BalShapes = New ICAOCommon.ICShape
        BalShapes.Shape = BalHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeSOLIDS).Add

        'Name the new shape so we can get it later.
        BalShapes.Shape.Name = "Balls"
        'Give the shape a position.
        Position = BalShapes.Position
        'Zero the position.
        Position.Zero(ICAOCommon.ICPosition.ICZeroParameters.Zero_ICS)
        If bDoubleRow Then
            ' This is the midpoint of the lower groove chord, which runs from dblOffset to
            ' Thickness / 2 - dblOffset / 2. Thickness 20 and offset 3 give 5.75.
            Position.PosZ = (dblOffset + (Thickness / 2 - dblOffset / 2)) / 2
        Else
            Position.PosZ = Thickness / 2 - BallDiameter / 2
        End If
        'Put the shape at the position we just set.
        Position.SetShapePosition()

        'Get the history of the shape
        NewShape = New ICAOCommon.ICShape

        BearHistory = BalShapes.History
        NewShape.Shape = BearHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.eyeCOMPONENTS).Add
        NewPos = NewShape.Position

        'Zero out the new position
        NewPos.Zero(ICAOCommon.ICPosition.ICZeroParameters.Zero_ICS)
        'Set the new posistion 
        NewPos.SetShapePosition()

        'Return the Profile object of the component.
        BearProf = NewShape.Component(15, True).Profile

        BearPath = BearProf.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeCOMPONENT_PROFILELINE).Add

        'Path
        BearPath.SetStartPoint(0, -BallDiameter / 2)
        ' The half-circle runs from -BallDiameter / 2 to +BallDiameter / 2, so here PosZ is the
        ' ball centre.
        BearPath.AddArcTo(0, BallDiameter / 2, 0.5)

        'Create the shape with this information.
        NewShape.Shape.Update()
        'Reset the size box to fit the new round object.
        NewShape.Shape.ResetSizeBox()

        '*****************create balls*******************
        'Find how many degrees each repetition will have.

        If bDoubleRow Then

            ReDim dr(Number)

            dr(1) = BalShapes.Shape

        End If

        dblDegreeDivision = (Math.PI * 2) / Number
        'Creates a loop to repeat X amount of times
        For lCtrSingleRow = 1 To Number - 1

            Debug.Print("Single Row " & CStr(lCtrSingleRow) & " of " & CStr(Number))

            'Find the current degree of rotation.
            dblDegreeScale = lCtrSingleRow * dblDegreeDivision
            'Find the rectangular coordinates of X and Y based upon the
            '   for the bearing nuts.
            dblExtrudeDistance = Math.Cos(dblDegreeScale) * (BearingDiameter / 2)
            dblRotationAngle = Math.Sin(dblDegreeScale) * (BearingDiameter / 2)

            'Copy the original object and put it in a new one.
            NewShape = New ICAOCommon.ICShape
            NewShape.Shape = BalShapes.Shape.Copy(True)
            NewPos = New ICAOCommon.ICPosition
            NewPos = NewShape.Position
            'Change the position so each one is on the screw point.
            NewPos.PosX = NewPos.PosX + dblExtrudeDistance
            NewPos.PosY = NewPos.PosY + dblRotationAngle
            'Set the new position for the new object.
            NewPos.SetShapePosition()

            If bDoubleRow Then
                dr(lCtrSingleRow + 1) = NewShape.Shape
            End If

        Next

        Position = BalShapes.Position
        Position.PosX = Position.PosX + BearingDiameter / 2
        Position.SetShapePosition()

        If bDoubleRow Then

            'Creates a loop to repeat X amount of times
            For lCtrDoubleRow = 1 To Number

                Position.Shape = dr(lCtrDoubleRow).Copy(True)
                ' This is the midpoint of the upper groove chord, from Thickness / 2 + dblOffset /
                ' 2 to Thickness - dblOffset. The same numbers give 14.25, which mirrors 5.75
                ' about mid-thickness.
                Position.PosZ = ((Thickness / 2) + (dblOffset / 2) + (Thickness - dblOffset)) / 2

                'Find the current degree of rotation.
                If bShiftAngle Then
                    dblDegreeScale = (lCtrDoubleRow - 1) * dblDegreeDivision + (dblDegreeDivision / 2)

                Else
                    dblDegreeScale = lCtrDoubleRow * dblDegreeDivision
                End If

                'Find the rectangular coordinates of X and Y based upon the
                '   for the bearing nuts.
                dblExtrudeDistance = Math.Cos(dblDegreeScale) * (BearingDiameter / 2)
                dblRotationAngle = Math.Sin(dblDegreeScale) * (BearingDiameter / 2)

                Position.PosX = dblExtrudeDistance
                Position.PosY = dblRotationAngle
                'Set the new position for the new object.
                Position.SetShapePosition()

                Debug.Print("Double Row " & CStr(lCtrDoubleRow) & " of " & CStr(Number))

            Next lCtrDoubleRow

        End If

        BalShapes = Nothing
        Shape = Nothing
        Position = Nothing
        NewShape = Nothing
        NewPos = Nothing

        Exit Sub

ErrorHandler:

        'Unable to complete function. Usually an indication that the feature has corrupted geometry parameters.
        'Program should have behaved correctly with GIGO (Garbage in Garbage out) layout but it didn't.

    End Sub

#End Region

End Module
