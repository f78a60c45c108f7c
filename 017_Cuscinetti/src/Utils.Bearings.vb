' Geometry and scene helpers for the bearing builders: ring offsets and ball or roller counts from
' bearing dimensions, two-dimensional line algebra on slope-intercept lines (a tSlopeEquation
' holds slope M and intercept b), and creation of a spin shape in the IronCAD scene. The line
' helpers build on each other: a perpendicular through a point is intersected with the original
' line to find its foot, which gives both the point-to-line distance and the mirrored point.
' AddSpinShape returns the new assembly, its spin and an empty profile polyline together in a
' tSpinShapeData, and UpdateSpinShape later rebuilds that spin. The last two functions classify a
' scene shape by reading its first external-variables component.
Imports ICAOCommon
Imports IronCADCOMInterop

''' <summary>The bearings' own part of Utils: ring and rolling-element geometry, the spin shape, the
''' bearing family and test. The rest of Utils (Utils.vb) is shared with 003, 010 and 026.</summary>
Partial Module Utils

    ' The registry key and the default folder of the library helpers (Utils.Library.vb).
    Friend Const PartKey As String = "Bearings"
    ''' <summary>
    ''' With both constants equal, the library defaults in Utils.Library.vb become the folder
    ''' "Bearings\" and the file "Bearings.ini".
    ''' </summary>
    Friend Const PartFolder As String = PartKey

    ''' <summary>
    ''' First the half-chord where a ball of radius BallDiameter/2 crosses a line at distance
    ''' (BearingDiameter - InsideRingOuterDiameter)/2: ball 10, bearing 40, ring 34 give sqrt(25 -
    ''' 9) = 4. Single row splits the rest over two sides, (12 - 8)/2 = 2 for Thickness 12; double
    ''' row shares it among three gaps, (20 - 16)/3 = 1.33. A distance larger than the ball radius
    ''' makes the root NaN, and too small a Thickness gives a negative result.
    ''' </summary>
    Public Function GetBallBearingBottomOffset(ByVal BallDiameter As Double, ByVal BearingDiameter As Double, ByVal InsideRingOuterDiameter As Double, ByVal Thickness As Double, Optional ByVal bDoubleRow As Boolean = False) As Double
        Dim result As Double

        ' Compute the radius of the ellipse that keeps the ring centered on the ball
        result = ((BallDiameter / 2.0) ^ 2 - (BearingDiameter / 2.0 - InsideRingOuterDiameter / 2.0) ^ 2) ^ 0.5

        ' Find how much smaller the ring is than the ellipse
        If bDoubleRow Then
            result = (Thickness - (result * 4.0)) / 3.0
        Else
            result = (Thickness - (result * 2.0)) / 2.0
        End If

        Return result
    End Function

    Public Function GetBallBearingIntersection(ByVal BallDiameter As Double, ByVal BearingDiameter As Double, ByVal InsideRingOuterDiameter As Double)
        ' Compute the value of the x coordinate of the intersection point (y = 0)
        '  of the ellipse that keeps the ring centered on the ball
        Dim result As Double

        result = (InsideRingOuterDiameter / 2.0) - ((BearingDiameter / 2.0) - (BallDiameter / 2.0))

        Return result

    End Function

    ''' <summary>
    ''' Adds a new assembly under Assembly, a spin inside that assembly and a polyline in the spin's
    ''' profile; the caller draws into objPath and then calls UpdateSpinShape.
    ''' </summary>
    Public Function AddSpinShape(ByVal Assembly As Object) As tSpinShapeData
        Dim objSpinData As tSpinShapeData
        objSpinData.cPart = New ICAOCommon.ICShape
        objSpinData.cSpin = New ICAOCommon.ICShape
        Dim objIC As New ICAOCommon.ICPosition
        With objIC
            ' One zeroed position object is applied to each new shape in turn.
            .Zero(ICAOCommon.ICPosition.ICZeroParameters.eZeroAll)

            Dim history As Object
            Dim assy As Object
            Dim spin As Object

            history = GetShapeHistory(Assembly)

            assy = history.Shapes(EyeShapeTypes.eAssembly).Add
            .Shape = assy
            .SetShapePosition()

            ' The spin goes into the history of the new assembly, not of the Assembly argument.
            history = GetShapeHistory(assy)
            spin = history.Shapes(EyeShapeTypes.eSpin).Add
            .Shape = spin
            .SetShapePosition()

            Dim objAccess, objAPProfile, objPolyline As Object
            ' An existing ace-spine component is reused (the first one); otherwise one is added. A
            ' new polyline is added to its profile in either case.
            If spin.Components(EyeShapeComponentTypes.eAcespines).Count = 0 Then
                objAccess = spin.Components(EyeShapeComponentTypes.eAcespines).Add()
            Else
                objAccess = spin.Components(EyeShapeComponentTypes.eAcespines).Item(1)
            End If
            objAPProfile = objAccess.Profile
            objPolyline = objAPProfile.Components(EyeShapeComponentTypes.eAcePolyline).Add()

            objSpinData.cPart.Shape = assy
            objSpinData.cSpin.Shape = spin
            objSpinData.objPath = objPolyline
        End With
        objIC = Nothing
        Return objSpinData
    End Function

    Public Sub UpdateSpinShape(ByVal SpinShapeData As tSpinShapeData)
        ' The size box is reset only after the update, so it follows the rebuilt spin.
        SpinShapeData.cSpin.Shape.Update()
        SpinShapeData.cSpin.Shape.ResetSizeBox()
    End Sub

    Public Function GetBallBearingCount(ByVal BallDiameter As Double, ByVal MeanBearingDiameter As Double) As Long
        Dim theta As Double
        Dim dblCount As Double
        Dim lCount As Long

        Debug.Assert(BallDiameter > 0 And MeanBearingDiameter > 0)

        ' atan(ball radius / mean radius) is the half-angle one ball covers seen from the bearing
        ' axis; the factor 1.5 enlarges the angle allotted to each ball.
        theta = System.Math.Atan(BallDiameter / 2.0 / (MeanBearingDiameter / 2.0)) * 1.5

        ' 2π/theta/2 equals π/theta. Example: ball 10 on mean diameter 60 gives theta =
        ' 1.5*atan(5/30) = 0.2477, so 12.68.
        dblCount = Math.PI * 2.0 / theta / 2.0

        ' Int truncates, so 12.68 gives 12; ball 10 on mean diameter 56 gives 11.85 and so 11.
        lCount = Int(dblCount)

        ' Be sure we are an even number
        ' - - - - - - - - - - - - - - -

        If lCount Mod 2 Then                    ' if it is odd, subtract 1 ( ull force to even)
            ' An odd count drops by one, so 11 becomes 10 and the result is even.
            lCount = lCount - 1
        End If

        Return lCount

    End Function

    Public Sub DestructSpinShapeData(ByVal SpinShapeData As tSpinShapeData)

        SpinShapeData.cPart = Nothing
        SpinShapeData.cSpin = Nothing

    End Sub

    Public Function GetRollerBearingCount(ByVal RollerDiameter As Double, ByVal MeanRollerDiameter As Double) As Long
        ' Rollers use the ball formula unchanged, with the roller diameter in place of the ball's.
        Return (GetBallBearingCount(RollerDiameter, MeanRollerDiameter))
    End Function

    Public Function GetRollerDiameter(ByVal BoreDiameter As Double, ByVal OutsideDiameter As Double) As Double
        ' 60% of the radial section: bore 20 and outside 52 give (32/2)*0.6 = 9.6.
        GetRollerDiameter = ((OutsideDiameter - BoreDiameter) / 2.0) * 0.6
    End Function

    Public Function GetLineIntersectPoint(ByVal tLineOne As BearingsRoller.tSlopeEquation, ByVal tLineTwo As BearingsRoller.tSlopeEquation) As BearingsRoller.tPoint
        Dim dblRunDifference As Double
        Dim dblRise As Double
        Dim Result As BearingsRoller.tPoint

        ' Equal slopes would make the divisor below zero.
        Debug.Assert(Not tLineOne.M = tLineTwo.M)

        dblRunDifference = tLineOne.b - tLineTwo.b
        dblRise = tLineTwo.M - tLineOne.M

        ' Solves M1*x + b1 = M2*x + b2, so x = (b1 - b2)/(M2 - M1). Example: y = 2x + 1 and y = -x
        ' + 4 give x = -3/-3 = 1, y = 3.
        Result.X = dblRunDifference * (1.0 / dblRise)

        Result.Y = tLineOne.M * Result.X + tLineOne.b

        GetLineIntersectPoint.X = Result.X
        GetLineIntersectPoint.Y = Result.Y

        Return GetLineIntersectPoint
    End Function

    Public Function MovePointAlongLineByDistance(ByVal Point As BearingsRoller.tPoint, ByVal Line As BearingsRoller.tSlopeEquation, ByVal Distance As Double) As BearingsRoller.tPoint
        Dim dblUnitVectorLength As Double
        Dim dblUnitVectorX As Double
        Dim dblUnitVectorY As Double
        Dim Result As BearingsRoller.tPoint

        ' The direction (1, M) is normalised, so a positive Distance moves towards larger X.
        ' Example: M = 0.75 gives (0.8, 0.6), and 5 from (0, 0) lands on (4, 3).
        dblUnitVectorLength = 1 / ((1 + (Line.M ^ 2)) ^ 0.5)
        dblUnitVectorX = dblUnitVectorLength * 1
        dblUnitVectorY = dblUnitVectorLength * Line.M

        Result.X = Point.X + (Distance * dblUnitVectorX)
        Result.Y = Point.Y + (Distance * dblUnitVectorY)

        MovePointAlongLineByDistance.X = Result.X
        MovePointAlongLineByDistance.Y = Result.Y

        Return MovePointAlongLineByDistance
    End Function

    Public Function GetPointDistance(ByVal PointOne As BearingsRoller.tPoint, ByVal PointTwo As BearingsRoller.tPoint) As Double
        Dim dblDeltaX As Double
        Dim dblDeltaY As Double
        Dim dblDistance As Double

        dblDeltaX = PointTwo.X - PointOne.X
        dblDeltaY = PointTwo.Y - PointOne.Y

        dblDistance = ((dblDeltaX ^ 2) + (dblDeltaY ^ 2)) ^ 0.5

        Return (dblDistance)
    End Function

    Public Function GetShortestDistanceToPointFromLine(ByVal Point As BearingsRoller.tPoint, ByVal Line As BearingsRoller.tSlopeEquation) As Double
        Dim InvertedEquation As BearingsRoller.tSlopeEquation
        Dim IntersectPoint As BearingsRoller.tPoint

        ' The perpendicular through Point meets Line at its closest point; a horizontal Line trips
        ' the zero-slope assert in InverseEquationAboutPoint.
        InvertedEquation = InverseEquationAboutPoint(Point, Line)

        IntersectPoint = GetLineIntersectPoint(InvertedEquation, Line)

        Return (GetPointDistance(IntersectPoint, Point))

    End Function

    Public Function InverseEquationAboutPoint(ByVal Point As BearingsRoller.tPoint, ByVal Equation As BearingsRoller.tSlopeEquation) As BearingsRoller.tSlopeEquation
        Dim Result As BearingsRoller.tSlopeEquation
        Dim dblInverseSlope As Double

        Debug.Assert(Not (Equation.M = 0))

        ' The perpendicular slope is -1/M, and b puts Point on it. Example: M = 2 at (2, 3) gives
        ' slope -0.5 and b = 3 + 1 = 4.
        dblInverseSlope = ((1.0 / -Equation.M))
        Result.M = dblInverseSlope
        Result.b = Point.Y + (Point.X * -(dblInverseSlope))

        InverseEquationAboutPoint.M = Result.M
        InverseEquationAboutPoint.b = Result.b

        Return InverseEquationAboutPoint
    End Function

    Public Function GetLineEquationForTwoPoints(ByVal PointOne As BearingsRoller.tPoint, ByVal PointTwo As BearingsRoller.tPoint) As BearingsRoller.tSlopeEquation
        Dim dblDeltaY As Double
        Dim dblDeltaX As Double
        Dim dblSlope As Double
        Dim Result As BearingsRoller.tSlopeEquation

        ' Equal X means a vertical line, which slope-intercept form cannot hold.
        Debug.Assert(Not (PointOne.X = PointTwo.X))

        dblDeltaY = PointTwo.Y - PointOne.Y
        dblDeltaX = PointTwo.X - PointOne.X

        dblSlope = dblDeltaY / dblDeltaX

        Result.M = dblSlope
        ' Example: (1, 1) and (3, 5) give slope 2 and b = 1 - 2 = -1.
        Result.b = PointOne.Y + (PointOne.X * -dblSlope)

        GetLineEquationForTwoPoints.M = Result.M
        GetLineEquationForTwoPoints.b = Result.b

        Return GetLineEquationForTwoPoints
    End Function

    Public Function GetEquationFromPointAndSlope(ByVal Point As BearingsRoller.tPoint, ByVal Slope As Double) As BearingsRoller.tSlopeEquation

        Dim Result As BearingsRoller.tSlopeEquation

        Result.M = Slope
        Result.b = Point.Y + (Point.X * -Slope)

        GetEquationFromPointAndSlope.M = Result.M
        GetEquationFromPointAndSlope.b = Result.b

        Return GetEquationFromPointAndSlope
    End Function

    Public Function GetEllipticalRatioFromSegmentLength(ByVal SegmentLength As Double, ByVal CircleRadius As Double) As Double

        Dim SegmentRadiusY As Double
        Dim SegmentInsetY As Double
        Dim Result As Double

        ' given the total width of a segment, and the radius of the cylinder, find the scaling ratio to 
        ' circulize the point of the ellipse

        Debug.Assert(SegmentLength <= (CircleRadius * 2.0) And SegmentLength > 0)

        SegmentRadiusY = (CircleRadius ^ 2 - (SegmentLength / 2.0) ^ 2) ^ 0.5 ' from x^2 + y^2 = r^2; x = SegmentLength / 2

        ' The inset is the height of the circular cap cut off by the chord. Example: radius 5 and
        ' chord 8 give 3, inset 2 and ratio 0.25; a chord of the full diameter gives 0.5.
        SegmentInsetY = CircleRadius - SegmentRadiusY

        Result = SegmentInsetY / SegmentLength  ' Return the inset divided by the width of the segment

        Return Result
    End Function

    'Da linea e punto restituisce punto specolare
    Public Function MirrorPointAboutLine(ByVal Point As BearingsRoller.tPoint, ByVal Line As BearingsRoller.tSlopeEquation) As BearingsRoller.tPoint
        Dim PerpendicularEquation As BearingsRoller.tSlopeEquation
        Dim IntersectionPoint As BearingsRoller.tPoint
        Dim dblDeltaX As Double
        Dim dblDeltaY As Double
        Dim MirrorPoint As BearingsRoller.tPoint

        PerpendicularEquation = InverseEquationAboutPoint(Point, Line)
        IntersectionPoint = GetLineIntersectPoint(PerpendicularEquation, Line)

        dblDeltaX = IntersectionPoint.X - Point.X
        dblDeltaY = IntersectionPoint.Y - Point.Y

        ' The foot of the perpendicular is the midpoint between Point and its mirror, so the same
        ' step is added again. Example: (0, 0) about y = -x + 2 has foot (1, 1) and mirror (2, 2).
        MirrorPoint.X = IntersectionPoint.X + dblDeltaX
        MirrorPoint.Y = IntersectionPoint.Y + dblDeltaY

        MirrorPointAboutLine.X = MirrorPoint.X
        MirrorPointAboutLine.Y = MirrorPoint.Y

        Return MirrorPointAboutLine


    End Function

    Public Function GetCylindricalThrustRollerCount(ByVal RollerDiameter As Double, ByVal InsideRollerRadius As Double) As Long
        Dim theta As Double
        Dim TotalCount As Double
        Dim dblRollerCount As Long

        Debug.Assert(RollerDiameter > 0 And InsideRollerRadius > 0)

        ' Here the full angle 2*atan(r/R) a roller covers around InsideRollerRadius is used,
        ' enlarged by 1.5; the count is 2π over it.
        theta = Math.Atan(RollerDiameter / 2.0 / InsideRollerRadius) * 2.0

        theta = theta * 1.5

        TotalCount = 2.0 * Math.PI / theta

        ' CInt rounds to nearest (ties to even) where GetBallBearingCount truncates: roller 10 on
        ' radius 30 gives 12.68, so 13 and then 12 after the even step.
        dblRollerCount = CInt(TotalCount)

        If dblRollerCount Mod 2 Then
            dblRollerCount = dblRollerCount - 1
        End If

        Return (dblRollerCount)

    End Function

    Public Function GetFamilyOfComponent(ByVal objShape As Object) As Integer
        Dim objCustomData As Object

        Dim iFamily As Integer

        ' -1 is returned when there are no external variables or value slot 1 of the first
        ' component is none of the three bearing types; otherwise name slot 0 is converted to
        ' Integer.
        iFamily = -1
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).Item(1)

            ' caso di Library for 2D preview 
            If (objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 1).Value = "IPBallBearing") Or (objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 1).Value = "IPRollerBearing") Or (objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 1).Value = "IPThrustBearing") Then
                iFamily = objCustomData.Variable(EyeVariableComponentVariables.eVariableName, 0).Value
            Else
                ' shape IronPRO non i Bearing, è un flange o Housing
            End If
        Else
            ' Non ci sono Custom Data....
        End If

        Return iFamily
    End Function

    ' serve per saoer se uno Shape dipende da IronPROBearing
    Public Function isAnIronPROBearing(ByVal objShape As Object) As Boolean
        Dim bRes As Boolean = False
        ' controllo che lo shape abbia custom data (BearingCode e IPBearings)
        ' controllo Family
        If (objShape.Type = EyeShapeTypes.eAssembly) Or (objShape.Type = EyeShapeTypes.ePart) Then
            If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
                Dim objCustomData As Object
                objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).Item(1)
                ' Parts and assemblies qualify (shape type 0 builds parts), and any type ending in
                ' "Bearing" is accepted. That is wider than the three names GetFamilyOfComponent
                ' checks. Both sides of And are always evaluated.
                If (objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 0).Value = "IronPRO") And (objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 1).Value.ToString.EndsWith("Bearing")) Then bRes = True
            End If
        End If
        Return bRes
    End Function
End Module
