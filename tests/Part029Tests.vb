Imports ICAOCommon
Imports ICStandIn
Imports Xunit

Public Class Part029Tests

    <Fact>
    Public Sub ConvertsLengthsBetweenUnitsAndPageUnits()
        Dim cUnits As New UnitUtils
        Assert.Equal(1.0, cUnits.ConvertUnits(Nothing, 25.4, UnitUtils.ICUnit.ICU_Millimeter, UnitUtils.ICUnit.UN_inch), 9)
        Assert.Equal(304.8, cUnits.ConvertUnits(Nothing, 1, UnitUtils.ICUnit.icFeet, UnitUtils.ICUnit.icMillimeters), 9)
        ' page units come from the page's document: 12 mm are 1.2 cm, 0.012 m in system units
        Dim doc As HostDoc = New HostApp(True).NewDoc()
        doc.Units = "cm"
        cUnits.Page = doc
        Assert.Equal(1.2, cUnits.ConvertUnits(Nothing, 12, UnitUtils.ICUnit.MM, UnitUtils.ICUnit.UNIT_PAGEUNITS), 9)
        Assert.Equal(0.012, cUnits.ConvertUnits(Nothing, 1.2, UnitUtils.ICUnit.icPageUnit, UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS), 9)
        Assert.Equal(Math.PI / 2, cUnits.ConvertUnits(Nothing, 90, UnitUtils.ICUnit.icDegrees, UnitUtils.ICUnit.icRadians), 9)
    End Sub

    <Fact>
    Public Sub TransformsPointsAndDirections()
        ' a quarter turn about Z, then a move by (10, 0, 5): (1, 0, 0) goes to (10, 1, 5)
        Dim m As New ICMatrix4d
        Dim vAxis As New ICVector4d
        vAxis.SetPosition(0, 0, 2)
        m.SetRotationAboutArbitraryAxis(vAxis, 90)
        m.SetTranslation(10, 0, 5)
        Dim p As New ICVector4d
        p.SetPosition(1, 0, 0)
        Dim q As ICVector4d = m.MultiplyByPoint(p)
        Assert.Equal(10.0, q.X, 9) : Assert.Equal(1.0, q.Y, 9) : Assert.Equal(5.0, q.Z, 9)
        Dim v As ICVector4d = m.MultiplyByVector(p)
        Assert.Equal(0.0, v.X, 9) : Assert.Equal(1.0, v.Y, 9) : Assert.Equal(0.0, v.Z, 9)

        ' axis and angle back; the inverse brings the point home
        Dim dX, dY, dZ, dAngle As Double
        m.GetAxisAndAngle(dX, dY, dZ, dAngle)
        Assert.Equal(1.0, dZ, 9) : Assert.Equal(90.0, dAngle, 9)
        Dim mInv As New ICMatrix4d
        mInv.Copy(m)
        mInv.Invert()
        Dim r As ICVector4d = mInv.MultiplyByPoint(q)
        Assert.Equal(1.0, r.X, 9) : Assert.Equal(0.0, r.Y, 9) : Assert.Equal(0.0, r.Z, 9)

        ' this transform first, then a half turn about X: (1, 0, 0) ends at (10, -1, -5)
        Dim mX As New ICMatrix4d
        mX.SetRotation(1, 180)
        m.MultiplySelfByMatrix(mX)
        q = m.MultiplyByPoint(p)
        Assert.Equal(10.0, q.X, 9) : Assert.Equal(-1.0, q.Y, 9) : Assert.Equal(-5.0, q.Z, 9)
    End Sub

    <Fact>
    Public Sub MapsOnePointAndDirectionOntoAnother()
        ' +Z at the origin onto -X at (0, 0, 3): (0, 0, 1) on the old axis lands at (-1, 0, 3)
        Dim m As New ICMatrix4d
        Dim o As New ICVector4d, z As New ICVector4d, t As New ICVector4d, n As New ICVector4d
        z.SetPosition(0, 0, 1)
        t.SetPosition(0, 0, 3)
        n.SetPosition(-2, 0, 0)
        m.SetRotationFromPtAndVecToPtAndVec(o, z, t, n)
        Dim q As ICVector4d = m.MultiplyByPoint(z)
        Assert.Equal(-1.0, q.X, 9) : Assert.Equal(0.0, q.Y, 9) : Assert.Equal(3.0, q.Z, 9)
        Assert.Equal(ICVector4d.ICColinearStatus.COLINEAR_SAMEDIRECTIONS, m.MultiplyByVector(z).GetColinearStatus(n))
        Assert.Equal(ICVector4d.ICColinearStatus.cvcNotColinear, z.GetColinearStatus(n))
    End Sub

    <Fact>
    Public Sub PlacesShapesOfTheSceneAndWalksTheirTree()
        Dim doc As HostDoc = New HostApp(True).NewDoc()
        doc.Units = "in"
        Dim asm As HostShape = doc.Root.AddChild("assembly", "Assembly")
        Dim cScene As New SceneUtils
        Dim part As Object = cScene.GetShapeHistory(asm).Shapes(2).Add

        ' a quarter turn about Z at (10, 0, 0): the part's (1, 0, 0) lies at (10, 1, 0) in the assembly
        Dim cShape As New ICShape With {.Shape = part}
        Dim cPos As ICPosition = cShape.Position
        cPos.PosX = 10
        cPos.RotAngle = 90
        cPos.SetShapePosition()
        Dim p As New ICVector4d
        p.SetPosition(1, 0, 0)
        Dim q As ICVector4d = cShape.SizeboxToParentTransform.MultiplyByPoint(p)
        Assert.Equal(10.0, q.X, 9) : Assert.Equal(1.0, q.Y, 9) : Assert.Equal(0.0, q.Z, 9)
        ' the host's model keeps metres: 10 inches of the page are 0.254 m
        Assert.Equal(0.254, CType(part, HostShape).GlobalMatrix(12), 9)

        ' page units are the document's: 2 inches of the page are 50.8 mm
        Assert.Equal(50.8, cScene.ConvertUnits(CType(part, HostShape).Page, 2, UnitUtils.ICUnit.icPageUnit, UnitUtils.ICUnit.MM), 9)

        Assert.Same(asm, cScene.GetShapeParent(part))
        cScene.DeleteShape(part)
        Assert.Empty(asm.Children)
    End Sub

    <Fact>
    Public Sub LooksUpBearingsByBoreAndSizes()
        ' a bore alone finds the first bearing with it: 6004, 20 x 42 x 12
        Dim cBall As New ICAOStandard.BearingStandards With {.TypeOfBearing = ICAOStandard.BearingStandards.BearingTypes.FloatingBearing, .Bearing = 1}
        cBall.SetDimensionsTable()
        cBall.BoreDiameter = 20
        Dim bFound As Boolean
        Assert.Equal(42.0, cBall.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_DiameterMax, bFound))
        Assert.True(bFound)
        ' with the outside diameter too: 6204, 20 x 47 x 14, balls of 7.938 on a 33.5 pitch circle
        cBall.OutsideDiameter = 47
        Assert.Equal(14.0, cBall.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Thickness, bFound))
        Assert.Equal(7.938, cBall.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension9, bFound))
        Assert.Equal(29.531, cBall.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Bearings_Dimension4, bFound), 3)

        ' NU 206: rollers between the 37.5 inner and 55.5 outer raceway are 9 high
        Dim cRoller As New ICAOStandard.BearingStandards With {.TypeOfBearing = ICAOStandard.BearingStandards.BearingTypes.CollectionBuiltInBearings, .Bearing = ICAOStandard.BearingStandards.TypeOfBear.RU}
        cRoller.SetDimensionsTable()
        cRoller.BoreDiameter = 30
        cRoller.OutsideDiameter = 62
        Assert.Equal(9.0, cRoller.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.O_surface_of_pin, bFound))
        Assert.Equal(37.5, cRoller.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.O_of_inner_spacer, bFound))

        ' a bearing no table holds: not found, sizes worked out from those given, no lubrication hole
        cRoller.Bearing = ICAOStandard.BearingStandards.TypeOfBear.SL
        cRoller.BoreDiameter = 33
        cRoller.OutsideDiameter = 70
        cRoller.Thickness = 20
        Assert.Equal(20.0, cRoller.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.Thickness, bFound))
        Assert.False(bFound)
        Assert.Equal(0.0, cRoller.GetDimension(ICAOStandard.BearingStandards.BearingDimensions.D_lug_width, bFound))
    End Sub

End Class
