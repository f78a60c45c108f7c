Option Strict Off
Option Explicit On

Imports IronCADCOMInterop

''' <summary>
''' Every routine adds one user shape named "Body" to the first boolean component of objParent and
''' draws a profile whose path points all have negative Y. The parent must already hold a boolean
''' component.
''' </summary>
Module GeometryUtilsEng

    '==================================================================================
    'Script description

    'Creates an outer ring
    '==================================================================================
    Public Sub CreateExternal(ByVal objParent As Object, _
                              ByVal dblInsideDiameter As Double, _
                              ByVal dblOutsideDiameter As Double, _
                              ByVal dblThickness As Double, _
                              ByVal dblHoleRadius As Double, _
                              ByVal iDirection As Integer)

        ' Late-bound through Option Strict Off, so a Nothing parent throws here before any
        ' geometry is built. iDirection is not logged.
        Debug.Print("Rings.CreateExternal(" & objParent.Name & "," & dblInsideDiameter & "," & dblOutsideDiameter & "," & dblThickness & "," & dblHoleRadius & ")")

        Dim objBody As Object               'Outer body of the part
        Dim objSolid As Object              'Solid representing the raw material
        Dim objProfileSolid As Object       'Solid component of the body
        Dim objProfileComponent As Object   'Profile component of the body
        Dim objProfile As Object            'Outline shape (rectangle to machine down to the ring size)
        Dim objLine As Object
        Dim dblPitch As Double              'Pitch of each tooth
        Dim dblStartPX, dblStartPY As Double  'Start Point (X,Y)
        Dim dblEndPX, dblEndPY As Double    'End Point (X,Y)
        Dim dblToothRadius As Double        'Radius of the ring teeth
        Dim dblInsideRadius As Double       'Inside radius
        Dim dblHoleOffset As Double         'Offset for the hole
        Dim dblHoleX, dblHoleY As Double    'Hole X,Y coordinate
        Dim dblPartZ As Double              'Thickness of the part
        Dim dblRht As Double

        'Determine the part height
        If iDirection = 1 Then
            ' Only iDirection 1 keeps the base at Z 0. Any other value, including 0, lowers the
            ' body by its thickness.
            dblPartZ = 0
        Else
            dblPartZ = -dblThickness
        End If

        '==============================================================================================================
        'Build a block to represent the raw material
        '==============================================================================================================
        objSolid = objParent.Components(EyeShapeComponentTypes.eSyBooleanComponent).Item(1)

        'Create the main shape
        objBody = objSolid.Shapes(EyeShapeTypes.eSyShapeUser).Add()

        '   Set the name of the shape
        objBody.Name = "Body"

        '-- Initialize the sizebox for this shape to the correct length and width
        Utils.InitializeSizebox(objBody, dblOutsideDiameter / 2, dblOutsideDiameter / 2, dblThickness)

        '-- Set the position
        Utils.SetShapePosition(objBody, 0, 0, dblPartZ)

        '-- Set the achor position of this shape to the center of the sizebox
        Utils.SetShapeAnchorPosition(objBody, 0, 0, 0)

        '-- Add a solid component
        If objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Count = 0 Then

            'Initialize a new solid component
            objProfileSolid = objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Add()

        Else

            'Use the existing solid component
            objProfileSolid = objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Item(1)

        End If

        '-- Set the thickness
        objProfileSolid.Variable(EyeSolidComponentVariables.eSySCV_Thickness).Value = dblThickness

        '-- Add a profile component
        If objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Count = 0 Then

            'Initialize a new profile component
            objProfileComponent = objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Add()

        Else
            objProfileComponent = objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Item(1)

        End If

        '-- Get the profile of the profile component
        objProfile = objProfileComponent.Profile

        'Determine the ring geometry
        dblPitch = (dblOutsideDiameter - dblInsideDiameter) / 4
        dblStartPX = -(dblPitch / 2)
        ' This is the radial width of the ring, used as a length and not as a coordinate. It is 8
        ' in the example.
        dblEndPX = dblOutsideDiameter - dblInsideDiameter
        ' The X offset is halved again here. With ID 20 and OD 28 the pitch is 2 and start X is
        ' -1, so this gives -sqrt(100 - 0.25), about -9.987. If the inside radius is below a
        ' quarter of the pitch, the root is of a negative number and yields NaN.
        dblStartPY = -System.Math.Pow((System.Math.Pow((dblInsideDiameter / 2), 2) - System.Math.Pow((-dblStartPX / 2), 2)), 0.5)
        dblEndPY = dblStartPY - dblEndPX
        ' Despite its name, this is used as an X coordinate: where the outside circle reaches
        ' height dblStartPY. For the example it is -sqrt(196 - 99.75), about -9.811. The result is
        ' NaN when the outside radius is smaller than |dblStartPY|.
        dblToothRadius = -System.Math.Pow((System.Math.Pow((dblOutsideDiameter / 2), 2) - System.Math.Pow(-dblStartPY, 2)), 0.5)
        dblHoleOffset = dblStartPY
        ' The hole X is half of the outer corner X (-9 in the example, so -4.5). The hole Y is
        ' midway between the two leg ends (about -13.987).
        dblHoleX = (dblStartPX - (dblOutsideDiameter - dblInsideDiameter)) / 2
        dblHoleY = (dblStartPY + dblEndPY) / 2
        ' The value is negative because dblStartPX is negative. For the example it is (10 + 9.987)
        ' / -2, about -9.99.
        dblInsideRadius = (dblInsideDiameter / 2 + Math.Abs(dblStartPY)) / (2 * dblStartPX)
        ' For the example this is (14 + 9.987) / (2 * -9.811), about -1.22. The arc call negates
        ' it.
        dblRht = (dblOutsideDiameter / 2 + Math.Abs(dblHoleOffset)) / (2 * dblToothRadius)

        'Build a series of points to represent the ring
        objLine = objProfile.Components(EyeShapeComponentTypes.eSyPointComponent).Add()
        ' The path is mirrored about the Y axis, and the final arc ends on this start point so the
        ' outline closes. Changing one side needs the matching change with X negated.
        objLine.SetStartPoint(dblStartPX, dblStartPY)
        objLine.AddLineTo(dblStartPX, dblEndPY)
        objLine.AddLineTo(dblStartPX - (dblOutsideDiameter - dblInsideDiameter), dblEndPY)
        ' The third argument is fixed here and does not scale with the ring size.
        objLine.AddArcTo(dblToothRadius, dblHoleOffset, -0.18)
        objLine.AddArcTo(-dblToothRadius, dblHoleOffset, -dblRht)
        objLine.AddArcTo(-dblStartPX + (dblOutsideDiameter - dblInsideDiameter), dblEndPY, -0.18)
        objLine.AddLineTo(-dblStartPX, dblEndPY)
        objLine.AddLineTo(-dblStartPX, dblStartPY)
        objLine.AddArcTo(dblStartPX, dblStartPY, dblInsideRadius)

        'Add a hole for the chuck
        objLine = objProfile.Components(EyeShapeComponentTypes.eSyPointComponent).Add()
        objLine.SetStartPoint(dblHoleX, dblHoleY)
        objLine.AddEllipse(dblHoleX, dblHoleY, dblHoleRadius)

        'Add a hole for the chuck
        objLine = objProfile.Components(EyeShapeComponentTypes.eSyPointComponent).Add()
        ' This hole mirrors the first one across the Y axis.
        objLine.SetStartPoint(-dblHoleX, dblHoleY)
        objLine.AddEllipse(-dblHoleX, dblHoleY, dblHoleRadius)

        '-- Update the part
        objBody.Update()

        '-- Now reset the sizebox to match the overall shape
        objBody.ResetSizeBox()

    End Sub

    '==================================================================================
    'Script description

    'Creates an inner ring
    '==================================================================================
    Public Sub CreateInternal(ByVal objParent As Object, _
                              ByVal dblInsideDiameter As Double, _
                              ByVal dblOutsideDiameter As Double, _
                              ByVal dblThickness As Double, _
                              ByVal dblHoleRadius As Double, _
                              ByVal iDirection As Integer)

        Debug.Print("Rings.CreateInternal(" & objParent.Name & "," & dblInsideDiameter & "," & dblOutsideDiameter & "," & dblThickness & "," & dblHoleRadius & ")")

        Dim objBody As Object               'Outer body of the part
        Dim objSolid As Object              'Solid representing the raw material
        Dim objProfileSolid As Object       'Solid component of the body
        Dim objProfileComponent As Object   'Profile component of the body
        Dim objProfile As Object            'Outline shape (rectangle to machine down to the ring size)
        Dim objLine As Object
        Dim dblPitch As Double              'Pitch of each tooth
        Dim dblStartPX, dblStartPY As Double    'Start Point (X,Y)
        Dim dblEndPX1, dblEndPY1 As Double      'End Point (X,Y)
        Dim dblEndPX2, dblEndPY2 As Double      'End Point (X,Y)
        Dim dblToothRadius As Double        'Radius of the ring teeth
        Dim dblInsideRadius As Double       'Inside radius
        Dim dblHoleX, dblHoleY As Double    'Hole X,Y coordinate
        Dim dblPartZ As Double              'Thickness of the part
        Dim dblRadius As Double             'Radius of the fillet at the pointer
        Dim dblToothAngle As Double         'Angle of the tooth
        Dim dblEndAngle As Double           'Angle to the inside end points

        'Determine the part height
        If iDirection = 1 Then
            dblPartZ = 0
        Else
            dblPartZ = -dblThickness
        End If

        '==============================================================================================================
        'Build a block to represent the raw material
        '==============================================================================================================
        objSolid = objParent.Components(EyeShapeComponentTypes.eSyBooleanComponent).Item(1)

        'Create the main shape
        objBody = objSolid.Shapes(EyeShapeTypes.eSyShapeUser).Add()

        '   Set the name of the shape
        objBody.Name = "Body"

        '-- Initialize the sizebox for this shape to the correct length and width
        Utils.InitializeSizebox(objBody, dblOutsideDiameter / 2, dblOutsideDiameter / 2, dblThickness)

        '-- Set the position
        Utils.SetShapePosition(objBody, 0, 0, dblPartZ)

        '-- Set the achor position of this shape to the center of the sizebox
        Utils.SetShapeAnchorPosition(objBody, 0, 0, 0)

        '-- Add a solid component
        If objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Count = 0 Then

            'Initialize a new solid component
            objProfileSolid = objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Add()

        Else

            'Use the existing solid component
            objProfileSolid = objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Item(1)

        End If

        '-- Set the thickness
        objProfileSolid.Variable(EyeSolidComponentVariables.eSySCV_Thickness).Value = dblThickness

        '-- Add a profile component
        If objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Count = 0 Then

            'Initialize a new profile component
            objProfileComponent = objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Add()

        Else
            objProfileComponent = objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Item(1)

        End If

        '-- Get the profile of the profile component
        objProfile = objProfileComponent.Profile

        'Determine the ring geometry
        dblToothAngle = 40
        dblEndAngle = 20
        ' System.Math trig works in radians, so both degree values are converted first.
        dblToothAngle = dblToothAngle * (System.Math.PI / 180)
        dblEndAngle = dblEndAngle * (System.Math.PI / 180)
        dblPitch = dblOutsideDiameter - dblInsideDiameter
        dblRadius = dblPitch / 2.5
        ' With ID 40 and OD 48 the pitch is 8, and the factor is 24 - 14 = 10, giving about
        ' (-3.42, -9.40). Once the outside radius is below 1.75 pitches the factor turns negative
        ' and the point flips to the other side of the centre. For ID 20 and OD 28 it is exactly
        ' 0.
        dblEndPX2 = -((dblOutsideDiameter / 2) - (dblPitch * 1.75)) * System.Math.Sin(dblToothAngle / 2)
        dblEndPY2 = -((dblOutsideDiameter / 2) - (dblPitch * 1.75)) * System.Math.Cos(dblToothAngle / 2)
        dblStartPX = -(dblOutsideDiameter / 2) * System.Math.Sin(dblToothAngle / 2)
        dblStartPY = -(dblOutsideDiameter / 2) * System.Math.Cos(dblToothAngle / 2)
        ' For ID 40 and OD 48 the outer points are about (-8.21, -22.55), so this is (24 + 22.55)
        ' / (2 * -8.21), about -2.83.
        dblToothRadius = (dblOutsideDiameter / 2 + Math.Abs(dblStartPY)) / (2 * dblStartPX)
        ' These points lie on the inside circle at 20 + 20 = 40 degrees from the negative Y axis,
        ' about (-12.86, -15.32) for ID 40.
        dblEndPX1 = -(dblInsideDiameter / 2) * System.Math.Sin((dblToothAngle / 2) + dblEndAngle)
        dblEndPY1 = -(dblInsideDiameter / 2) * System.Math.Cos((dblToothAngle / 2) + dblEndAngle)
        dblInsideRadius = (dblInsideDiameter / 2 + Math.Abs(dblEndPY1)) / (2 * dblEndPX1)
        ' The hole centre sits at 20 + 20 / 2.5 = 28 degrees, one hole radius in from the inside
        ' circle, so its outermost point lies on that circle. With radius 1 and ID 40 it is about
        ' (-8.92, -16.78).
        dblHoleX = -((dblInsideDiameter / 2) - dblHoleRadius) * System.Math.Sin((dblToothAngle / 2) + dblEndAngle / 2.5)
        dblHoleY = -((dblInsideDiameter / 2) - dblHoleRadius) * System.Math.Cos((dblToothAngle / 2) + dblEndAngle / 2.5)

        'Build a series of points to represent the ring
        objLine = objProfile.Components(EyeShapeComponentTypes.eSyPointComponent).Add()
        ' The path starts and ends at the inner tooth point, which closes the outline before the
        ' fillets are added.
        objLine.SetStartPoint(dblEndPX2, dblEndPY2)
        objLine.AddLineTo(dblStartPX, dblStartPY)
        objLine.AddArcTo(-dblStartPX, dblStartPY, -dblToothRadius)
        objLine.AddLineTo(-dblEndPX2, dblEndPY2)
        objLine.AddLineTo(-dblEndPX1, dblEndPY1)
        objLine.AddArcTo(dblEndPX1, dblEndPY1, dblInsideRadius)
        objLine.AddLineTo(dblEndPX2, dblEndPY2)
        ' The fillet positions refer to the order of the path elements built above. Adding or
        ' removing a segment changes which corners get rounded. The radius is pitch / 2.5, which
        ' is 3.2 for a pitch of 8.
        objLine.AddFilletAt(1, dblRadius)
        objLine.AddFilletAt(5, dblRadius)
        objLine.AddFilletAt(7, dblRadius)
        objLine.AddFilletAt(9, dblRadius)

        'Add a hole for the chuck
        objLine = objProfile.Components(EyeShapeComponentTypes.eSyPointComponent).Add()
        objLine.SetStartPoint(dblHoleX, dblHoleY)
        objLine.AddEllipse(dblHoleX, dblHoleY, dblHoleRadius)

        'Add a hole for the chuck
        objLine = objProfile.Components(EyeShapeComponentTypes.eSyPointComponent).Add()
        objLine.SetStartPoint(-dblHoleX, dblHoleY)
        objLine.AddEllipse(-dblHoleX, dblHoleY, dblHoleRadius)

        '-- Update the part
        objBody.Update()

        '-- Now reset the sizebox to match the overall shape
        objBody.ResetSizeBox()

    End Sub

    '==================================================================================
    'Script description

    'Creates an outer lug ring
    '==================================================================================
    Public Sub CreateLugExternal(ByRef objParent As Object, _
                              ByRef dblInsideDiameter As Double, _
                              ByRef dblOutsideDiameter As Double, _
                              ByRef dblThickness As Double, _
                              ByRef dblHoleRadius As Double, _
                              ByVal iDirection As Integer)

        ' The arguments are ByRef but are never assigned here, so the caller's values stay
        ' unchanged. This variant draws no pliers holes.
        Debug.Print("Rings.CreateLugExternal(" & objParent.Name & "," & dblInsideDiameter & "," & dblOutsideDiameter & "," & dblThickness & "," & dblHoleRadius & ")")

        Dim objBody As Object                'Outer body of the part
        Dim objSolid As Object               'Solid representing the raw material
        Dim objProfileSolid As Object        'Solid component of the body
        Dim objProfileComponent As Object    'Profile component of the body
        Dim objProfile As Object             'Outline shape (rectangle to machine down to the ring size)
        Dim objLine As Object
        Dim dblPitch As Double               'Pitch of each tooth
        Dim dblStartPX, dblStartPY As Double 'Start Point (X,Y)
        Dim dblEndPX, dblEndPY As Double     'End Point (X,Y)
        Dim dblToothRadius As Double         'Radius of the ring teeth
        Dim dblInsideRadius As Double        'Inside radius
        Dim dblHoleOffset As Double          'Offset for the hole
        Dim dblPartZ As Double               'Thickness of the part
        Dim dblRht As Double
        Dim dblExtrude As Double             'Holes positions on circle

        'Determine the part height
        If iDirection = 1 Then
            dblPartZ = 0
        Else
            dblPartZ = -dblThickness
        End If

        '==============================================================================================================
        'Build a block to represent the raw material
        '==============================================================================================================
        objSolid = objParent.Components(EyeShapeComponentTypes.eSyBooleanComponent).Item(1)

        'Create the main shape
        objBody = objSolid.Shapes(EyeShapeTypes.eSyShapeUser).Add()

        '   Set the name of the shape
        objBody.Name = "Body"

        '-- Initialize the sizebox for this shape to the correct length and width
        Utils.InitializeSizebox(objBody, dblOutsideDiameter / 2, dblOutsideDiameter / 2, dblThickness)

        '-- Set the position
        Utils.SetShapePosition(objBody, 0, 0, dblPartZ)

        '-- Set the achor position of this shape to the center of the sizebox
        Utils.SetShapeAnchorPosition(objBody, 0, 0, 0)

        '-- Add a solid component
        If objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Count = 0 Then

            'Initialize a new solid component
            objProfileSolid = objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Add()

        Else

            'Use the existing solid component
            objProfileSolid = objBody.Components(EyeShapeComponentTypes.eSyProfileSolidComponent).Item(1)

        End If

        '-- Set the thickness
        objProfileSolid.Variable(EyeSolidComponentVariables.eSySCV_Thickness).Value = dblThickness

        '-- Add a profile component
        If objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Count = 0 Then

            'Initialize a new profile component
            objProfileComponent = objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Add()

        Else
            objProfileComponent = objBody.Components(EyeShapeComponentTypes.eSyProfileComponent).Item(1)

        End If

        '-- Get the profile of the profile component
        objProfile = objProfileComponent.Profile

        'Determine the ring geometry
        dblPitch = (dblOutsideDiameter - dblInsideDiameter) / 4
        dblStartPX = -(dblPitch / 2)
        dblEndPX = dblOutsideDiameter - dblInsideDiameter
        ' The ring width less one hole diameter, halved. A width of 8 and a hole radius of 1 give
        ' 3.
        dblExtrude = (dblEndPX - dblHoleRadius * 2) / 2
        dblStartPY = -System.Math.Pow((System.Math.Pow((dblInsideDiameter / 2), 2) - System.Math.Pow((-dblStartPX / 2), 2)), 0.5)
        dblEndPY = dblStartPY - dblEndPX
        ' The tooth X is taken on a circle widened by dblExtrude. For ID 20, OD 28 and hole radius
        ' 1 that is -sqrt(15.5² - 99.75), about -11.85.
        dblToothRadius = (-System.Math.Pow((System.Math.Pow(((dblOutsideDiameter + dblExtrude) / 2), 2) - System.Math.Pow(-dblStartPY, 2)), 0.5))
        dblHoleOffset = dblStartPY
        dblInsideRadius = (dblInsideDiameter / 2 + Math.Abs(dblStartPY)) / (2 * dblStartPX)
        dblRht = (dblOutsideDiameter / 2 + Math.Abs(dblHoleOffset)) / (2 * dblToothRadius)

        'Build a series of points To represent the ring
        objLine = objProfile.Components(EyeShapeComponentTypes.eSyPointComponent).Add()
        objLine.SetStartPoint(dblStartPX, dblStartPY)
        objLine.AddLineTo(dblStartPX, dblStartPY - dblExtrude)
        ' The arc ends are width - 2 * dblExtrude apart, which is exactly one hole diameter (2 in
        ' the example). If the hole diameter exceeds the width, dblExtrude goes negative and the
        ' points cross.
        objLine.AddArcTo(dblStartPX, dblEndPY + dblExtrude, -0.5)
        objLine.AddLineTo(dblStartPX, dblEndPY)
        ' The run toward the tooth is half the ring width here, whereas CreateExternal uses the
        ' full width.
        objLine.AddLineTo(dblStartPX - (dblOutsideDiameter - dblInsideDiameter) / 2, dblEndPY)
        objLine.AddArcTo(dblToothRadius, dblHoleOffset, -0.05)
        objLine.AddArcTo(-dblToothRadius, dblHoleOffset, -dblRht)
        objLine.AddArcTo(-dblStartPX + (dblOutsideDiameter - dblInsideDiameter) / 2, dblEndPY, -0.05)
        objLine.AddLineTo(-dblStartPX, dblEndPY)
        objLine.AddLineTo(-dblStartPX, dblEndPY + dblExtrude)
        objLine.AddArcTo(-dblStartPX, dblStartPY - dblExtrude, -0.5)
        objLine.AddLineTo(-dblStartPX, dblStartPY)
        objLine.AddArcTo(dblStartPX, dblStartPY, dblInsideRadius)

        '-- Update the part
        objBody.Update()

        '-- Now reset the sizebox to match the overall shape
        objBody.ResetSizeBox()
    End Sub

End Module
