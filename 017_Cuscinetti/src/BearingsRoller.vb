''' <summary>
''' Ring profiles are drawn in each spin shape's radius (X) and axial (Y) plane, with Y = 0 at one
''' bearing face. Every radius is half the diameter passed in.
''' </summary>
Module BearingsRoller
#Region "BEARINGS_ROLLER"

    '-Function   CreateRU
    '-Purpose    Function to create a Roller Bearing 
    '-Inputs     Parent as Object...................................The Mother Shape where create shape
    '            BoreDiameter------.................................The Bore Diameter
    '            OutsideDiameter--.................................The Outside Diameter
    '            dblThickness-------...............................The Bearing Tickness
    '            RollerHeight-------...............................The Balls Width
    '            FlatEdgeDiameter-----.............................The Flange Diameter
    '            OutsideRingInnerDiam-----.........................The Outside Ring Diameter
    '            bIsFullDetailed------.............................Flag to set if it is a Parametric Model
    '            iShapeType-----...................................The Recipient Shape 1={Shape 0={Volume(Solid)}
    '            iBallNumber----...................................The Balls Number

    Public Sub CreateRU(ByVal Parent As Object _
                               , ByVal dblBoreDiameter As Double _
                               , ByVal dblOutsideDiameter As Double _
                               , ByVal dblThickness As Double _
                               , ByVal dblRollerHeight As Double _
                               , ByVal dblFlatEdgeDiameter As Double _
                               , ByVal dblOutsideRingInnerDiam As Double _
                               , ByVal dblRadius1 As Double _
                               , ByVal dblRadius3 As Double _
                               , ByVal bIsFullDetailed As Boolean _
                               , ByVal iShapeType As Integer _
                               , ByVal iBallNumber As Integer)

#Region "DECLARATION"
        'Declare Variables

        Dim tSpinShapeIR As tSpinShapeData

        Dim objPath As Object

        ' dblBottomOffset centres the rollers axially, so a thickness of 20 and a roller height of
        ' 14 leave 3 at each face. dblRollerToRing is that offset times tan 15°, so 3 gives about
        ' 0.80, the radial step of the chamfers.
        Dim dblBottomOffset As Double
        Dim dblRollerToRing As Double
        Dim dblOuterGrooveWidth As Double
        Dim dblOuterGrooveDepth As Double
        Dim lngBallNumber As Long
        Dim dblBallDiameter As Double

        'Set the Roller Offset from the Ring Faces
        dblBottomOffset = (dblThickness - dblRollerHeight) / 2
        'Set the Roller-to-Ring Spacing ... Half Thickness * Tangent(15 deg)
        dblRollerToRing = dblBottomOffset * Math.Tan(ROLLER_RING_CHAMFER_ANGLE)

#End Region

#Region "Ring Calculation (Outside)"
        'Calculate the Outside Diameter Ring Groove Parameters
        dblOuterGrooveWidth = ((dblOutsideDiameter - dblOutsideRingInnerDiam) / 2) * (1 / 4)
        ' The groove width is a quarter of the outer ring wall, and the depth adds it to the
        ' radial gap between flange and ring bore. For example, OD 100, ring bore 80 and flange 60
        ' give a width of 2.5, a depth of 10 + 2.5 = 12.5, and a dblBallDiameter of 60 + 12.5 =
        ' 72.5.
        dblOuterGrooveDepth = ((dblOutsideRingInnerDiam - dblFlatEdgeDiameter) / 2) + dblOuterGrooveWidth
        'Calculate Roller Diameter
        dblBallDiameter = dblFlatEdgeDiameter + dblOuterGrooveDepth
#End Region

#Region "INSIDE RING CROSS SECTION PROFILE"

        'Call the Inside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "InsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo((dblFlatEdgeDiameter / 2) - dblRollerToRing, 0)
        ' The flange reaches full dblFlatEdgeDiameter only between the two offsets where the
        ' rollers sit. Toward each face it steps in by dblRollerToRing along a 15° chamfer.
        objPath.AddLineTo(dblFlatEdgeDiameter / 2, dblBottomOffset)              'LINE 1 SETTING

        objPath.AddLineTo(dblFlatEdgeDiameter / 2, dblThickness - dblBottomOffset)        'LINE 2 SETTING

        objPath.AddLineTo((dblFlatEdgeDiameter / 2) - dblRollerToRing, dblThickness)   'LINE 3 SETTING

        objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objPath.AddLineTo(dblBoreDiameter / 2, 0)


        ' Fillet indices count positions along this path, so adding or removing a segment above
        ' moves the rounding to another corner.
        objPath.AddFilletAt(1, dblRadius3)
        objPath.AddFilletAt(7, dblRadius3)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

#End Region

#Region "OUTSIDE RING CROSS SECTION PROFILE"

        'Call the Outside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "OutsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo(dblOutsideDiameter / 2, 0)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)        ' 'LINE 4 SETTING
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)   ' 'LINE 5 SETTING

        ' The groove spans the same axial band as the rollers and cuts outward by
        ' dblOuterGrooveWidth.
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness - dblBottomOffset)  ' 'LINE 6 SETTING
        objPath.AddLineTo((dblOutsideRingInnerDiam / 2) + dblOuterGrooveWidth, dblThickness - dblBottomOffset)  ' 'LINE 7 SETTING

        objPath.AddLineTo((dblOutsideRingInnerDiam / 2) + dblOuterGrooveWidth, dblBottomOffset)  'LINE 8 SETTING
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblBottomOffset)

        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, 0)

        objPath.AddFilletAt(2, dblRadius1)

        objPath.AddFilletAt(4, dblRadius1)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)


#End Region

#Region "BALL COMPONENTS"
        ' Go by use: the groove depth is passed as the roller diameter and dblBallDiameter as the
        ' placement diameter. In the example, rollers of 12.5 × 0.95 ≈ 11.88 centred at radius
        ' 36.25 span 30.3 to 42.2. That lies between the flange at 30 and the groove floor at
        ' 42.5.
        If bIsFullDetailed = True Then

            ' Any value below 4, including 0 or a negative number, means no count was given, so
            ' one is derived. A value of 4 or more is used as given.
            If iBallNumber < 4 Then
                lngBallNumber = GetRollerBearingCount(dblOuterGrooveDepth, dblBallDiameter)
            Else
                lngBallNumber = iBallNumber
            End If

            'Call and Place the Rollers
            'Function is called not only to create the Rollers but to create Cage and 
            'Inner and Outer Bearing too
            'Parameters dblBallDiameter and dblPCD are the mean of All Bearing
            'Inputs:
            'Parent as Object
            'lngBallNumber as Number of the Balls
            'dblInnerBearingDiameter the Inner Bearing Diameter
            'dblRollerHeight as Height of the Bearing
            'dblBottomOffset as Length of the Bearings
            'dblBallDiameter
            'dblPCD
            'iShapeType

            CreateRollerBearings(Parent, lngBallNumber, dblOuterGrooveDepth, dblRollerHeight, dblBottomOffset, dblBallDiameter, iShapeType)
        End If
        ' Only the data now in tSpinShapeIR, the outer ring's, is passed here. The inner ring's
        ' data was replaced when the second spin shape was added.
        DestructSpinShapeData(tSpinShapeIR)

#End Region


    End Sub

    '-Function   CreateRN
    '-Purpose    Function to create a Roller Bearing 
    '-Inputs     Parent as Object...................................The Mother Shape where create shape
    '            BoreDiameter------.................................The Bore Diameter
    '            OutsideDiameter--.................................The Outside Diameter
    '            dblThickness-------...............................The Bearing Tickness
    '            RollerHeight-------...............................The Balls Width
    '            InsideRingOuterDiam------........................The Inside Ring Ring Diameter
    '            FlatEdgeDiameter-----............................The Flange Diameter
    '            bIsFullDetailed------.............................Flag to set if it is a Parametric Model
    '            iShapeType-----...................................The Recipient Shape 1={Shape 0={Volume(Solid)}
    '            BallNumber----...................................The Balls Number

    Public Sub CreateRN(ByVal Parent As Object _
                               , ByVal dblBoreDiameter As Double _
                               , ByVal dblOutsideDiameter As Double _
                               , ByVal dblThickness As Double _
                               , ByVal dblRollerHeight As Double _
                               , ByVal dblInsideRingOuterDiam As Double _
                               , ByVal dblFlatEdgeDiameter As Double _
                               , ByVal dblRadius3 As Double _
                               , ByVal bIsFullDetailed As Boolean _
                               , ByVal iShapeType As Integer _
                               , ByVal iBallNumber As Integer)

#Region "DECLARATION"
        'Declare Variables

        Dim tSpinShapeIR As tSpinShapeData

        Dim objPath As Object

        Dim dblBottomOffset As Double
        Dim dblRollerToRing As Double
        Dim dblInnerGrooveWidth As Double
        Dim dblInnerGrooveDepth As Double

        Dim dblBallDiameter As Double

        Dim lngBallNumber As Long

        'Set the Roller Offset from the Ring Faces
        dblBottomOffset = (dblThickness - dblRollerHeight) / 2
        'Set the Roller-to-Ring Spacing ... Half Thickness * Tangent(15 deg)
        dblRollerToRing = dblBottomOffset * Math.Tan(ROLLER_RING_CHAMFER_ANGLE)
#End Region

        'Calculate the Inside Ring Groove Parameters
        dblInnerGrooveWidth = ((dblInsideRingOuterDiam - dblBoreDiameter) / 2) * (3 / 4)
        ' Here the groove is three quarters of the inner ring wall and cuts into the inner ring.
        ' For example, bore 40, ring OD 60 and flange 70 give a width of 7.5, a depth of 5 + 7.5 =
        ' 12.5, and a dblBallDiameter of 70 − 12.5 = 57.5. Rollers about 11.88 wide centred at
        ' radius 28.75 then clear the groove floor at 22.5 and the flange at 35.
        dblInnerGrooveDepth = ((dblFlatEdgeDiameter - dblInsideRingOuterDiam) / 2) + dblInnerGrooveWidth
        'Calculate Roller Diameter
        dblBallDiameter = dblFlatEdgeDiameter - dblInnerGrooveDepth

#Region "INSIDE RING CROSS SECTION PROFILE"

        'Call the Inside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)

        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "InsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, 0)
        ' The groove runs inward by dblInnerGrooveWidth between the two offsets.
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblBottomOffset)              'LINE 1 SETTING

        objPath.AddLineTo((dblInsideRingOuterDiam / 2) - dblInnerGrooveWidth, dblBottomOffset)        'LINE 2 SETTING

        objPath.AddLineTo((dblInsideRingOuterDiam / 2) - dblInnerGrooveWidth, dblThickness - dblBottomOffset)   'LINE 3 SETTING
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness - dblBottomOffset)              'LINE 1 SETTING
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness)
        objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objPath.AddLineTo(dblBoreDiameter / 2, 0)


        objPath.AddFilletAt(1, dblRadius3)

        objPath.AddFilletAt(9, dblRadius3)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

#End Region

#Region "OUTSIDE RING CROSS SECTION PROFILE"

        'Call the Outside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "OutsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint((dblFlatEdgeDiameter / 2) + dblRollerToRing, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo(dblOutsideDiameter / 2, 0)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)        ' 'LINE 4 SETTING
        ' The outer ring bore mirrors the CreateRU inner ring. It sits at dblFlatEdgeDiameter
        ' between the offsets and widens by dblRollerToRing toward each face.
        objPath.AddLineTo((dblFlatEdgeDiameter / 2) + dblRollerToRing, dblThickness)   ' 'LINE 5 SETTING

        objPath.AddLineTo((dblFlatEdgeDiameter / 2), dblThickness - dblBottomOffset)  ' 'LINE 6 SETTING
        objPath.AddLineTo((dblFlatEdgeDiameter / 2), dblBottomOffset)  'LINE 8 SETTING
        objPath.AddLineTo((dblFlatEdgeDiameter / 2) + dblRollerToRing, 0)

        objPath.AddFilletAt(2, dblRadius3)

        objPath.AddFilletAt(4, dblRadius3)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

#End Region

#Region "BALL COMPONENTS"
        If bIsFullDetailed = True Then

            If iBallNumber < 4 Then
                lngBallNumber = GetRollerBearingCount(dblInnerGrooveDepth, dblBallDiameter)
            Else
                lngBallNumber = iBallNumber
            End If

            'Call and Place the Rollers
            'Function is called not only to create the Rollers but to create Cage and 
            'Inner and Outer Bearing too
            'Parameters dblBallDiameter and dblPCD are the mean of All Bearing
            'Inputs:
            'Parent as Object
            'lngBallNumber as Number of the Balls
            'dblInnerBearingDiameter the Inner Bearing Diameter
            'dblRollerHeight as Height of the Bearing
            'dblBottomOffset as Length of the Bearings
            'dblBallDiameter
            'dblPCD
            'iShapeType

            CreateRollerBearings(Parent, lngBallNumber, dblInnerGrooveDepth, dblRollerHeight, dblBottomOffset, dblBallDiameter, iShapeType)
        End If
        DestructSpinShapeData(tSpinShapeIR)

#End Region


    End Sub

    ''' <summary>
    ''' Builds a roller bearing whose two rings carry grooves of equal width. The roller diameter
    ''' comes from the bore and outside diameters, and the rollers centre on the mean of the two
    ''' ring faces.
    ''' </summary>
    Public Sub CreateRJ(ByVal Parent As Object _
                               , ByVal dblBoreDiameter As Double _
                               , ByVal dblOutsideDiameter As Double _
                               , ByVal dblThickness As Double _
                               , ByVal dblRollerHeight As Double _
                               , ByVal dblInsideRingOuterDiam As Double _
                               , ByVal dblOutsideRingInnerDiam As Double _
                               , ByVal dblRadius1 As Double _
                               , ByVal bIsFullDetailed As Boolean _
                               , ByVal iShapeType As Integer _
                               , ByVal iBallNumber As Integer)

#Region "DECLARATION"
        'Declare Variables

        Dim tSpinShapeIR As tSpinShapeData

        Dim objPath As Object

        Dim dblBottomOffset As Double
        Dim dblRollerToRing As Double
        Dim dblInnerGrooveWidth As Double

        Dim dblBallDiameter As Double

        Dim lngBallNumber As Long
        Dim dblMeanDiameter As Double

        'Set the Roller Offset from the Ring Faces
        dblBottomOffset = (dblThickness - dblRollerHeight) / 2
        'Set the Roller-to-Ring Spacing ... Half Thickness * Tangent(15 deg)
        dblRollerToRing = dblBottomOffset * Math.Tan(ROLLER_RING_CHAMFER_ANGLE)
#End Region

#Region "Ring Calculation (Inside)"
        'Calculate the Inside Diameter Ring Groove Parameters
        dblBallDiameter = GetRollerDiameter(dblBoreDiameter, dblOutsideDiameter)

        ' For example, ring diameters of 80 and 60 give a mean of 70.
        dblMeanDiameter = (dblOutsideRingInnerDiam + dblInsideRingOuterDiam) / 2

        ' With a roller diameter of 12, (60 − (70 − 12))/2 = 1, so the inner groove floor lands at
        ' radius 29, the rollers' inner edge. The outer ring reuses this width and reaches 41,
        ' their outer edge, because the mean lies midway between the ring faces.
        dblInnerGrooveWidth = ((dblInsideRingOuterDiam - (dblMeanDiameter - dblBallDiameter)) / 2)
#End Region

#Region "INSIDE RING CROSS SECTION PROFILE"

        'Call the Inside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "InsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo((dblInsideRingOuterDiam / 2) - (dblRollerToRing + dblInnerGrooveWidth), 0)
        objPath.AddLineTo((dblInsideRingOuterDiam / 2) - dblInnerGrooveWidth, dblBottomOffset)              'LINE 1 SETTING

        objPath.AddLineTo((dblInsideRingOuterDiam / 2) - dblInnerGrooveWidth, dblThickness - dblBottomOffset)        'LINE 2 SETTING

        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness - dblBottomOffset)              'LINE 1 SETTING
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness)
        objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)
        objPath.AddLineTo(dblBoreDiameter / 2, 0)


        objPath.AddFilletAt(1, dblRadius1)

        objPath.AddFilletAt(8, dblRadius1)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

#End Region
#Region "OUTSIDE RING CROSS SECTION PROFILE"

        'Call the Outside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "OutsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo(dblOutsideDiameter / 2, 0)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)        ' 'LINE 4 SETTING
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)   ' 'LINE 5 SETTING

        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness - dblBottomOffset)  ' 'LINE 6 SETTING
        objPath.AddLineTo((dblOutsideRingInnerDiam / 2) + dblInnerGrooveWidth, dblThickness - dblBottomOffset)  ' 'LINE 7 SETTING

        objPath.AddLineTo((dblOutsideRingInnerDiam / 2) + dblInnerGrooveWidth, dblBottomOffset)  'LINE 8 SETTING
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblBottomOffset)

        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, 0)

        objPath.AddFilletAt(2, dblRadius1)

        objPath.AddFilletAt(4, dblRadius1)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

#End Region

#Region "BALL COMPONENTS"
        If bIsFullDetailed = True Then

            If iBallNumber < 4 Then
                ' As in the other builders, the first argument is the roller size and the second
                ' the pitch diameter.
                lngBallNumber = GetRollerBearingCount(dblBallDiameter, dblMeanDiameter)
            Else
                lngBallNumber = iBallNumber
            End If

            'Call and Place the Rollers
            'Function is called not only to create the Rollers but to create Cage and 
            'Inner and Outer Bearing too
            'Parameters dblBallDiameter and dblPCD are the mean of All Bearing
            'Inputs:
            'Parent as Object
            'lngBallNumber as Number of the Balls
            'dblInnerBearingDiameter the Inner Bearing Diameter
            'dblRollerHeight as Height of the Bearing
            'dblBottomOffset as Length of the Bearings
            'dblBallDiameter
            'dblPCD
            'iShapeType

            CreateRollerBearings(Parent, lngBallNumber, dblBallDiameter, dblRollerHeight, dblBottomOffset, _
                               dblMeanDiameter, iShapeType)
        End If
        DestructSpinShapeData(tSpinShapeIR)

#End Region


    End Sub

    ''' <summary>
    ''' Like CreateRJ, except that dblRollerToRing holds the axial gap (thickness − roller height)/2
    ''' with no tangent applied, and it is passed where the others pass dblBottomOffset. The inner
    ''' ring is built from two spin shapes, both named InsideRing: a base disc up to that gap, and
    ''' the grooved body above it.
    ''' </summary>
    Public Sub CreateRT(ByVal Parent As Object _
                               , ByVal dblBoreDiameter As Double _
                               , ByVal dblOutsideDiameter As Double _
                               , ByVal dblThickness As Double _
                               , ByVal dblRollerHeight As Double _
                               , ByVal dblInsideRingOuterDiam As Double _
                               , ByVal dblOutsideRingInnerDiam As Double _
                               , ByVal dblRadius3 As Double _
                               , ByVal bIsFullDetailed As Boolean _
                               , ByVal iShapeType As Integer _
                               , ByVal iBallNumber As Integer)

#Region "DECLARATION"
        'Declare Variables

        Dim tSpinShapeIR As tSpinShapeData

        Dim objPath As Object

        Dim dblRollerToRing As Double

        Dim dblInnerGrooveWidth As Double

        Dim dblBallDiameter As Double

        Dim lngRollerNumber As Long
        Dim dblMeanDiameter As Double
        'Calculate Roller-to-Ring Spacing 
        'Parameters are actually assigned for bearing design parameters
        dblRollerToRing = (dblThickness - dblRollerHeight) / 2
#End Region

        'Calculate the Inside Diameter Ring Groove Parameters
        dblBallDiameter = GetRollerDiameter(dblBoreDiameter, dblOutsideDiameter)

        dblMeanDiameter = (dblOutsideRingInnerDiam + dblInsideRingOuterDiam) / 2

        'Calculate the Inner Groove Width
        dblInnerGrooveWidth = ((dblInsideRingOuterDiam - (dblMeanDiameter - dblBallDiameter)) / 2)
#Region "INSIDE RING CROSS SECTION PROFILE"

        'Call the Inside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "InsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, 0)
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblRollerToRing)              'LINE 1 SETTING

        objPath.AddLineTo(dblBoreDiameter / 2, dblRollerToRing)        'LINE 2 SETTING

        objPath.AddLineTo(dblBoreDiameter / 2, 0)
        objPath.AddFilletAt(1, dblRadius3)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

#End Region

#Region "OUTSIDE RING CROSS SECTION PROFILE"

        'Call the Inside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "InsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblBoreDiameter / 2, dblRollerToRing)
        'Add Lines to Close the Path
        objPath.AddLineTo((dblInsideRingOuterDiam / 2) - dblInnerGrooveWidth, dblRollerToRing)
        objPath.AddLineTo((dblInsideRingOuterDiam / 2) - dblInnerGrooveWidth, dblThickness - dblRollerToRing)        ' 'LINE 4 SETTING

        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness - dblRollerToRing)  ' 'LINE 5 SETTING
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, dblThickness)   ' 'LINE 5 SETTING

        objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)  ' 'LINE 6 SETTING
        objPath.AddLineTo(dblBoreDiameter / 2, dblRollerToRing)  ' 'LINE 7 SETTING

        objPath.AddFilletAt(6, dblRadius3)


        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

        'Set to Outer Ring the Component 
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Outside Ring Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "OutsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)


        objPath.AddLineTo(dblOutsideDiameter / 2, 0)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)        ' 'LINE 4 SETTING
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)   ' 'LINE 5 SETTING

        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness - dblRollerToRing)  ' 'LINE 6 SETTING
        objPath.AddLineTo((dblOutsideRingInnerDiam / 2) + dblInnerGrooveWidth, dblThickness - dblRollerToRing)  ' 'LINE 7 SETTING

        objPath.AddLineTo((dblOutsideRingInnerDiam / 2) + dblInnerGrooveWidth, dblRollerToRing)  'LINE 8 SETTING
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblRollerToRing)

        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, 0)

        objPath.AddFilletAt(2, dblRadius3)
        objPath.AddFilletAt(4, dblRadius3)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

#End Region

#Region "BALL COMPONENTS"
        If bIsFullDetailed = True Then

            If iBallNumber < 4 Then
                lngRollerNumber = GetRollerBearingCount(dblBallDiameter, dblMeanDiameter)
            Else
                lngRollerNumber = iBallNumber
            End If


            'Call and Place the Rollers
            'Function is called not only to create the Rollers but to create Cage and 
            'Inner and Outer Bearing too
            'Parameters dblBallDiameter and dblPCD are the mean of All Bearing
            'Inputs:
            'Parent as Object
            'lngBallNumber as Number of the Balls
            'dblInnerBearingDiameter the Inner Bearing Diameter
            'dblRollerHeight as Height of the Bearing
            'dblBottomOffset as Length of the Bearings
            'dblBallDiameter
            'dblPCD
            'iShapeType

            CreateRollerBearings(Parent, lngRollerNumber, dblBallDiameter, dblRollerHeight, dblRollerToRing, _
                               dblMeanDiameter, iShapeType)
        End If
        DestructSpinShapeData(tSpinShapeIR)

#End Region


    End Sub

#Region ""

    Public Sub CreateSL(ByVal Parent As Object _
                               , ByVal dblBoreDiameter As Double _
                               , ByVal dblOutsideDiameter As Double _
                               , ByVal dblThickness As Double _
                               , ByVal dblInsideRingOuterDiam As Double _
                               , ByVal dblOutsideRingInnerDiam As Double _
                               , ByVal dblRadius1 As Double _
                               , ByVal dblGrooveWidth As Double _
                               , ByVal dblHoleDiameter As Double _
                               , ByVal bIsFullDetailed As Boolean _
                               , ByVal iShapeType As Integer _
                               , ByVal iBallNumber As Integer)

#Region "GEOMETRIC CONSTRAINTS"
        Dim tSpinShapeIR As tSpinShapeData
        Dim objPath As Object

        ' dblRollerSphereRadius is the hypotenuse of half the outer ring bore and
        ' half the thickness, and it is used below as the sphere radius. For example, a bore of 80
        ' and a thickness of 30 give √(40² + 15²) ≈ 42.72.
        Dim dblRollerSphereRadius As Double
        Dim dblDummyHeight As Double
        ' dblRollerHeight is a thirteenth of the thickness, so 30 gives 2.31. dblDummyHeight is
        ' the rest halved, (30 − 2.31)/2 ≈ 13.85.
        Dim dblRollerHeight As Double
        ' dblDistanceBetweenCenters ends as the sagitta R − √(R² − h²) of a circle of radius
        ' dblRollerSphereRadius over half-chord dblDummyHeight: 42.72 − 40.41 ≈ 2.31. It is how far the inner
        ' ring face bulges past dblInsideRingOuterDiam/2.
        Dim dblDistanceBetweenCenters As Double
        Dim dblEllipticalRatio As Double
        Dim dblChamferSize As Double
        Dim bHasHole As Boolean
#End Region

        'Set Up the Roller Sphere Diameter
        dblRollerSphereRadius = Math.Pow((Math.Pow((dblOutsideRingInnerDiam / 2), 2) + Math.Pow((dblThickness / 2), 2)), 0.5)

        'Set the Roller Height as 1/13 of the Thickness
        dblRollerHeight = (1 / 13) * dblThickness

        'Set the Dummy Height
        dblDummyHeight = (dblThickness - dblRollerHeight) / 2
        'Set the Height
        dblDistanceBetweenCenters = Math.Pow(((Math.Pow(dblRollerSphereRadius, 2)) - (Math.Pow(dblDummyHeight, 2))), 0.5)
        'Invert Offset Value
        dblDistanceBetweenCenters = dblRollerSphereRadius - dblDistanceBetweenCenters

        'Call the Inside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "InsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath

        'Set elliptical Ratio
        dblEllipticalRatio = GetEllipticalRatio(dblDistanceBetweenCenters, dblDummyHeight)

        'Set Start Point
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo(dblInsideRingOuterDiam / 2, 0)
        'Add the Arc over the Ellipse
        objPath.AddArcTo((dblInsideRingOuterDiam / 2) + dblDistanceBetweenCenters, dblDummyHeight, dblEllipticalRatio)  'LINE 4 SETTING
        ' The inner ring face runs as an arc out to the bulge at dblDummyHeight, then straight
        ' across the middle band, then as an arc back to the ring radius at the far face.
        objPath.AddLineTo((dblInsideRingOuterDiam / 2) + dblDistanceBetweenCenters _
                          , dblThickness - dblDummyHeight)                                  'LINE 5 SETTING
        objPath.AddArcTo((dblInsideRingOuterDiam / 2), dblThickness, dblEllipticalRatio)  'LINE 6 SETTING
        objPath.AddLineTo(dblBoreDiameter / 2, dblThickness)                                'LINE 8 SETTING
        objPath.AddLineTo(dblBoreDiameter / 2, 0)

        objPath.AddFilletAt(1, dblRadius1)
        objPath.AddFilletAt(7, dblRadius1)
        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)


#Region "OUTSIDE RING CROSS SECTION PROFILE"

        'Call the Outside Ring spin Shape
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "OutsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Elliptical Ratio
        dblEllipticalRatio = (dblRollerSphereRadius - (dblOutsideRingInnerDiam / 2)) / dblThickness
        'Set Up the R.H.S Chamfer Dimensions
        dblChamferSize = ((dblOutsideDiameter - dblOutsideRingInnerDiam) / 2) * (1 / 6)
        'No Hole on the Outside Ring
        bHasHole = False
        'Set Start Point
        objPath.SetStartPoint(dblOutsideRingInnerDiam / 2, 0)
        'Add Lines to Close the Path
        objPath.AddLineTo(dblOutsideDiameter / 2, 0)
        'Add Lines at R.H.S (IF HOLE IS TRUE)
        If bHasHole Then
            objPath.AddLineTo(dblOutsideDiameter / 2, (dblThickness - dblGrooveWidth) / 2)
            objPath.AddLineTo(dblOutsideDiameter / 2 - dblChamferSize, (dblThickness - dblHoleDiameter) / 2)
            objPath.AddLineTo(dblOutsideDiameter / 2 - dblChamferSize, (dblThickness + dblHoleDiameter) / 2)
            objPath.AddLineTo(dblOutsideDiameter / 2, (dblThickness + dblGrooveWidth) / 2)
        End If

        ' The outer ring bore is the single arc that closes the path back to the start. Its ratio
        ' is (dblRollerSphereRadius − bore/2)/thickness, about (42.72 − 40)/30 ≈ 0.091 in the example.
        objPath.AddLineTo(dblOutsideDiameter / 2, dblThickness)        'LINE 3 SETTING
        objPath.AddLineTo(dblOutsideRingInnerDiam / 2, dblThickness)   'LINE 4 SETTING
        'Add the Arc over the Ellipse
        objPath.AddArcTo((dblOutsideRingInnerDiam / 2), 0, dblEllipticalRatio)  'LINE 8 SETTING
        'Add Filled Corners
        objPath.AddFilletAt(2, dblRadius1)

        ' The four hole lines add four segments to the path, which moves the second corner from
        ' index 4 to 8.
        If bHasHole Then
            objPath.AddFilletAt(8, dblRadius1)
        Else
            objPath.AddFilletAt(4, dblRadius1)
        End If

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)
#End Region

#Region "BALL COMPONENTS"

        Dim dblSphereRadius As Double
        Dim dblPartial As Double
        Dim dblCalculation As Double
        Dim tCoordinate1 As tPoint
        Dim tCoordinate2 As tPoint

        Dim dblTgBeta As Double
        Dim dblRollerAngle As Double

        Dim tSegment1 As tSlopeEquation
        Dim tPerpen1 As tSlopeEquation

        Dim dblHelp As Double
        Dim dblTemp, dblLeft As Double
        Dim dblRollerEllipticalRatio As Double
        Dim dblPitchDiameter As Double

        Dim Point1 As tPoint
        Dim Point2 As tPoint

        dblSphereRadius = dblRollerSphereRadius

        tCoordinate1.X = 0
        tCoordinate1.Y = 0

        tCoordinate2.X = (dblInsideRingOuterDiam / 2) + dblSphereRadius
        tCoordinate2.Y = dblThickness / 2
        ' dblTgBeta is the slope from the origin to a point one sphere radius beyond the inner
        ' ring face at mid-thickness. dblRollerAngle holds that angle in radians. With an
        ' inner ring diameter of 60 this is 15/72.72 ≈ 0.206, about 11.7°.
        dblTgBeta = (tCoordinate2.Y - tCoordinate1.Y) / (tCoordinate2.X - tCoordinate1.X)
        dblRollerAngle = System.Math.Atan(dblTgBeta)

        Debug.Print("Roller Angle : " & dblRollerAngle * (180 / Math.PI) & " Degrees")

        dblCalculation = Math.Pow(((tCoordinate2.X - tCoordinate1.X) ^ 2 + (tCoordinate2.Y - tCoordinate1.Y) ^ 2), 0.5)
        ' dblPartial is twice the sphere radius less that point's distance from the origin, and it
        ' becomes the maximum roller width: 85.44 − 74.25 ≈ 11.19.
        dblPartial = 2 * dblSphereRadius - dblCalculation

        Point1.X = (dblInsideRingOuterDiam / 2) + dblDistanceBetweenCenters
        Point1.Y = dblRollerHeight / 2

        'Set tSegment between Second and Third Point
        tSegment1.M = dblTgBeta
        tSegment1.b = 0
        'Set Perpendicular
        tPerpen1.M = -(1 / dblTgBeta)
        ' Math.Abs(M) equals −M because dblTgBeta is positive for positive dimensions. So b = y −
        ' M*x, and the line passes through Point1.
        tPerpen1.b = Point1.Y + (Point1.X * Math.Abs(tPerpen1.M))

        ' Point2 is the foot of the perpendicular from Point1 onto the line through the origin.
        ' Twice that distance is the roller height dblTemp, about 10.8 in the example.
        Point2 = GetLineIntersectPoint(tSegment1, tPerpen1)
        'Set the Height of the Trapezoid
        dblTemp = ((Math.Pow(((Point1.X - Point2.X) ^ 2 + (Point2.Y - Point1.Y) ^ 2), 0.5)) * 2)
        ' The roller height must lie between zero and half the thickness. This is checked only in
        ' debug builds.
        Debug.Assert(dblTemp < dblThickness / 2 And dblTemp > 0)

        dblLeft = Math.Pow((dblSphereRadius ^ 2 - (dblTemp / 2) ^ 2), 0.5)
        ' dblLeft becomes the base width: the maximum width less twice the sphere's drop over half
        ' the roller height, 11.19 − 2 × 0.34 ≈ 10.51.
        dblLeft = dblPartial - 2 * (dblSphereRadius - dblLeft)

        dblRollerEllipticalRatio = (dblPartial - dblLeft) / 2 / dblTemp

        dblHelp = ((dblLeft / 2) * Math.Cos(dblRollerAngle)) + Point1.X
        dblHelp = dblHelp - (dblTemp / 2 * Math.Sin(dblRollerAngle))

        ' dblHelp steps from Point1 half the base width along the tilt angle and back half the
        ' height across it. Doubled, it is the pitch diameter used for the count, about 72.7 in
        ' the example.
        dblPitchDiameter = dblHelp * 2

        Dim lngBallNumber As Long

        ' The count is settled here even when bIsFullDetailed is False.
        If iBallNumber < 4 Then
            lngBallNumber = GetRollerBearingCount(dblPartial, dblPitchDiameter)
        Else
            lngBallNumber = iBallNumber
        End If

        'Set the Angle between two Rolers
        tRollerData.dblAngle = dblRollerAngle
        'Set the Base Width
        tRollerData.dblBaseWidth = dblLeft
        'Set the Elliptical Ratio by segment
        tRollerData.dblEllipticalRatio = dblRollerEllipticalRatio
        'Set the Maximum Width
        tRollerData.dblMaximumWidth = dblPartial
        ' dblXPos is the radius of the roller circle. dblYPos is added to half the thickness when
        ' the first row is placed.
        tRollerData.dblXPos = Point1.X + (dblLeft / 2 * Math.Cos(dblRollerAngle))
        tRollerData.dblYPos = Point1.Y + (dblLeft / 2 * Math.Sin(dblRollerAngle))
        'Set Height
        tRollerData.dblHeight = dblTemp
        'Set the Thickness
        tRollerData.dblBearingThickness = dblThickness

        ' True here is the eighth argument, bIsSphericalRoller. Neither the zero sizes nor
        ' dblPitchDiameter are read on the spherical path, which places rollers from tRollerData.
        If bIsFullDetailed = True Then

            'Call and Place the Rollers
            'Function is called not only to create the Rollers but to create Cage and 
            'Inner and Outer Bearing too
            'Parameters dblBallDiameter and dblPCD are the mean of All Bearing
            'Inputs:
            'Parent as Object
            'lngBallNumber as Number of the Balls
            'dblInnerBearingDiameter the Inner Bearing Diameter
            'dblRollerHeight as Height of the Bearing
            'dblBottomOffset as Length of the Bearings
            'dblBallDiameter
            'dblPCD
            'iShapeType
            'bSpherical
            CreateRollerBearings(Parent, lngBallNumber, 0, 0, 0, dblPitchDiameter, iShapeType, True)

        End If

        DestructSpinShapeData(tSpinShapeIR)

#End Region


    End Sub

    ''' <summary>
    ''' Builds a tapered roller bearing; dblContactAngle comes in degrees. Every other point is
    ''' derived from the outer ring's sloped face, which meets the top at (dblSID/2, dblHeight).
    ''' </summary>
    Public Sub CreateTS(ByVal Parent As Object _
                          , ByVal dblBoreDiameter As Double _
                          , ByVal dblOutsideDiameter As Double _
                          , ByVal dblHeight As Double _
                          , ByVal dblRadius1 As Double _
                          , ByVal dblInsideRingHeight As Double _
                          , ByVal dblRadius3 As Double _
                          , ByVal dblOutsideRingHeight As Double _
                          , ByVal dblSID As Double _
                          , ByVal dblContactAngle As Double _
                          , ByVal bIsFullDetailed As Boolean _
                          , ByVal iShapeType As Integer _
                          , ByVal iBallNumber As Integer)

#Region "CODE"
        ' The angle is converted once here. The parameter is ByVal, so the caller's value is
        ' unchanged.
        dblContactAngle = dblContactAngle * (Math.PI / 180)

        Dim tSpinShapeIR As tSpinShapeData
        Dim objPath As Object
        Dim dblInsideRingWidth As Double

        Dim Point1 As tPoint
        Dim Point2 As tPoint
        Dim Point3 As tPoint
        Dim Point4 As tPoint

        Dim tSegement1 As tSlopeEquation
        Dim tSegement2 As tSlopeEquation
        Dim tParallel1 As tSlopeEquation

        Point1.X = dblSID / 2
        Point1.Y = dblHeight
        ' Point2 is the low end of the outer ring's sloped face, dblOutsideRingHeight below the
        ' top. The outer ring profile draws this point with the same expression, so the two must
        ' change together.
        Point2.X = Point1.X + (Math.Tan(dblContactAngle)) * dblOutsideRingHeight
        Point2.Y = dblHeight - dblOutsideRingHeight
        Debug.Assert(Point2.X < dblOutsideDiameter / 2)

        'Set Segement between Second and Third Point
        tSegement1 = GetLineEquationForTwoPoints(Point1, Point2)
        Point3.X = 0
        Point3.Y = tSegement1.b

        dblInsideRingWidth = GetPointDistance(Point3, Point2)

        ' Point4 is placed at distance dblInsideRingWidth from Point3, so that width must exceed
        ' |Point4.X|. Otherwise the square root is taken of a negative number and gives NaN.
        Point4.X = (dblSID / 2) - ((dblOutsideDiameter / 2) - Point2.X)
        Point4.Y = Point3.Y - (Math.Pow((dblInsideRingWidth ^ 2 - Point4.X ^ 2), 0.5))
        Debug.Assert(Point4.Y > 0)
        tSegement2 = GetLineEquationForTwoPoints(Point4, Point2)
        Point1.X = dblSID / 2
        Point1.Y = dblHeight
        ' tParallel1 takes the slope of tSegement2, so it is parallel to that line
        ' and passes through Point1, the outer ring corner at (dblSID/2, dblHeight).
        tParallel1 = GetEquationFromPointAndSlope(Point1, tSegement2.M)
        ' From here tSegement1 and Point2 take new meanings. tSegement1 becomes the line
        ' Point3–Point4, and Point2 becomes where that line meets tParallel1. The earlier Point2 is
        ' rebuilt further down, where it is needed again.
        tSegement1 = GetLineEquationForTwoPoints(Point3, Point4)
        Point2 = GetLineIntersectPoint(tSegement1, tParallel1)

        'Edit the Ring
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "InsideRing"
        'Get the Ring Profile
        objPath = tSpinShapeIR.objPath
        'Set Start Point
        objPath.SetStartPoint(dblBoreDiameter / 2, 0)
        objPath.AddLineTo(dblSID / 2, 0)
        ' The wall rises to where tSegement2, y = M*x + b, crosses x = dblSID/2.
        objPath.AddLineTo(dblSID / 2, dblSID / 2 * tSegement2.M + tSegement2.b)
        objPath.AddLineTo(Point4.X, Point4.Y)
        objPath.AddLineTo(Point2.X, Point2.Y)
        ' The back face ends where tParallel1 reaches dblInsideRingHeight, at x = (y − b)/M. A zero
        ' slope would divide by zero.
        objPath.AddLineTo((dblInsideRingHeight - tParallel1.b) / tParallel1.M, dblInsideRingHeight)
        objPath.AddLineTo(dblBoreDiameter / 2, dblInsideRingHeight)
        objPath.AddLineTo(dblBoreDiameter / 2, 0)

        objPath.AddFilletAt(1, dblRadius1)
        ' This fillet radius is a third of the rise from Point2 to the ring top. A top at 20 and a
        ' Point2.Y of 11 give 3.
        objPath.AddFilletAt(7, (dblInsideRingHeight - Point2.Y) / 3)
        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

        'Edit the Ring2
        tSpinShapeIR = AddSpinShape(Parent)
        'Set the Name for the Component
        tSpinShapeIR.cPart.Shape.Name = "OutsideRing"
        objPath = tSpinShapeIR.objPath
        objPath.SetStartPoint(dblSID / 2, dblHeight)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight)
        objPath.AddLineTo(dblOutsideDiameter / 2, dblHeight - dblOutsideRingHeight)
        objPath.AddLineTo(dblSID / 2 + (Math.Tan(dblContactAngle)) * dblOutsideRingHeight, dblHeight - dblOutsideRingHeight)
        objPath.AddLineTo(dblSID / 2, dblHeight)
        objPath.AddFilletAt(2, dblRadius3)

        'Update the Shape
        UpdateSpinShape(tSpinShapeIR)

        Dim lngBallNumber As Long
        Dim dblPartial, dblCalculation As Double

        ' Point2 no longer holds the low end of the outer ring's sloped face, so that point is
        ' rebuilt from Point1 with the same offset the outer ring profile uses. dblPartial, its
        ' distance to Point4, is the roller base width. Point1 is then reset to (dblSID/2,
        ' dblHeight), and its distance to the new Point2 gives the top width.
        Point1.X = Point1.X + (Math.Tan(dblContactAngle)) * dblOutsideRingHeight
        Point1.Y = dblHeight - dblOutsideRingHeight
        dblPartial = GetPointDistance(Point1, Point4)
        Point1.X = dblSID / 2
        Point1.Y = dblHeight
        dblCalculation = GetPointDistance(Point1, Point2)
        Dim tCoordinate3 As tPoint
        ' tCoordinate3 is taken half the base width from Point4 on tSegement2 and becomes the
        ' roller position. Twice its X is the diameter given to the roller count.
        tCoordinate3 = MovePointAlongLineByDistance(Point4, tSegement2, dblPartial / 2)

        If iBallNumber >= 4 Then
            lngBallNumber = iBallNumber
        Else
            lngBallNumber = GetRollerBearingCount(dblPartial, tCoordinate3.X * 2)
        End If

        Dim tSegement3 As tSlopeEquation = InverseEquationAboutPoint(tCoordinate3, tSegement2)
        ' tParallel1 is parallel to tSegement2, so this distance is the gap between the two lines,
        ' and it becomes the roller height.
        Dim dblHelp As Double = GetShortestDistanceToPointFromLine(tCoordinate3, tParallel1)
        tRollerData.dblAngle = Math.PI / 2 - Math.Atan(-tSegement3.M)
        tRollerData.dblBaseWidth = dblPartial
        tRollerData.dblTopWidth = dblCalculation
        tRollerData.dblXPos = tCoordinate3.X
        tRollerData.dblYPos = tCoordinate3.Y
        tRollerData.dblHeight = dblHelp

        ' The empty argument leaves bIsSphericalRoller False, and True sets bIsTaperRoller. The
        ' zero sizes are not read on the taper path, which takes everything from tRollerData.
        If bIsFullDetailed = True Then
            'Call and Place the Rollers
            'Function is called not only to create the Rollers but to create Cage and 
            'Inner and Outer Bearing too
            'Parameters dblBallDiameter and dblPCD are the mean of All Bearing
            'Inputs:
            'Parent as Object
            'lngBallNumber as Number of the Balls
            'dblInnerBearingDiameter the Inner Bearing Diameter
            'dblRollerHeight as Height of the Bearing
            'dblBottomOffset as Length of the Bearings
            'dblBallDiameter
            'dblPCD
            'iShapeType

            'bSpherical
            CreateRollerBearings(Parent, lngBallNumber, 0, 0, 0, 0, iShapeType, , True)
        End If

        DestructSpinShapeData(tSpinShapeIR)

#End Region


    End Sub

    'Function is used to create the Roller Bearing
    Public Structure tPoint
        Public X As Double
        Public Y As Double
    End Structure

    ''' <summary>
    ''' A line in slope-intercept form, y = M*x + b, as CreateTS evaluates it. A vertical line
    ''' cannot be held.
    ''' </summary>
    Public Structure tSlopeEquation
        Public M As Double
        Public b As Double
    End Structure

#End Region

    ''' <summary>
    ''' Describes one spherical or taper roller. Widths are full widths, dblAngle is a tilt in
    ''' radians, dblXPos is the placement radius, and dblYPos is the axial offset.
    ''' </summary>
    Public Structure tSphericalRollerData
        Public dblBaseWidth As Double
        Public dblTopWidth As Double
        Public dblMaximumWidth As Double
        Public dblHeight As Double
        Public dblEllipticalRatio As Double
        Public dblBearingThickness As Double
        Public dblAngle As Double
        Public dblXPos As Double
        Public dblYPos As Double

    End Structure

    '15 degrees in radians
    Private Const ROLLER_RING_CHAMFER_ANGLE As Double = 0.2617993877991494
    ''' <summary>
    ''' There is one module-wide copy of this data. CreateSL and CreateTS fill it, and
    ''' CreateRollerBearings reads it when either roller flag is set, so it must be filled before
    ''' that call. Fields a builder does not set keep what an earlier call left. CreateSL never sets
    ''' dblTopWidth. CreateTS never sets dblEllipticalRatio, dblMaximumWidth or dblBearingThickness.
    ''' </summary>
    Public tRollerData As tSphericalRollerData

#Region "ROLLER CREATION FUNCTIONS"
    'Function is used to create the Bearings and to position the Balls
    Private Sub CreateRollerBearings(ByVal objParent As Object _
                             , ByVal lngNumber As Long _
                             , ByVal dblRollerDiameter As Double _
                             , ByVal dblRollerHeight As Double _
                             , ByVal dblBottomOffset As Double _
                             , ByVal dblBearingDiameter As Double _
                             , ByVal iShapeType As Integer _
                             , Optional ByVal bIsSphericalRoller As Boolean = False _
                             , Optional ByVal bIsTaperRoller As Boolean = False)

        ' Rollers are drawn at 95% of the passed diameter, so 12.5 becomes 11.875. Only the
        ' cylindrical profile reads this value.
        dblRollerDiameter = dblRollerDiameter * 0.95

        ' One roller is built in a Rollers container under objParent and then copied around the
        ' axis. Spherical and taper rollers take their sizes and placement from tRollerData, and
        ' cylindrical ones take them from the arguments.
        Dim objShapeHistory As Object = GetShapeHistory(objParent)

        'ICShape is the Shape of the Single Roller
        Dim ICOneRollerShape As ICAOCommon.ICShape
        Dim ICOneRollerShapePosition As ICAOCommon.ICPosition
        Dim ICOneRollerShapeProfile As ICAOCommon.ICShape
        Dim objProfileHistory As Object
        Dim ProfObject As Object
        Dim ObjComponent As Object
        Dim objPath As Object
        Dim dblAngle, dblRadius, dblVoronoiX, dblVoronoiY As Double
        Dim ICRollerCopy As ICAOCommon.ICShape
        Dim ICRollerCopyPosition As ICAOCommon.ICPosition
        Dim lngCounter As Long
        Dim objRollersShape As Object
        'Set Up the Common Shape Variables
        'Create the Shape Cages 

        'Introduce the Shape 
        If iShapeType = 0 Then
            ' iShapeType 0 picks one container type, and any other value picks the other.
            objRollersShape = objShapeHistory.Shapes(CType(3, IronCADCOMInterop.EyeShapeTypes)).Add
        Else
            objRollersShape = objShapeHistory.Shapes(CType(1, IronCADCOMInterop.EyeShapeTypes)).Add
        End If

        'Call the Position function for the Shape
        ICOneRollerShapePosition = New ICAOCommon.ICPosition
        'Add the Shape with the History
        ICOneRollerShapePosition.Shape = objRollersShape
        'Zero the History
        ICOneRollerShapePosition.Zero()
        'Set Shape Position
        ICOneRollerShapePosition.SetShapePosition()

        'Turn Off the Cage Shape
        TurnOffSizeboxHandles(objRollersShape)
        'Set Name the Shape 
        objRollersShape.Name = "Rollers"


        'Set Shape History
        objShapeHistory = GetShapeHistory(objRollersShape)
        'Set the Roller Shape
        ICOneRollerShape = New ICAOCommon.ICShape
        'Shape the Roller Elements
        ICOneRollerShape.Shape = objShapeHistory.Shapes(CType(3, IronCADCOMInterop.EyeShapeTypes)).Add
        'Set Roller Name
        If bIsSphericalRoller = True Then
            ICOneRollerShape.Shape.Name = "SphericalRollers"
        Else
            ICOneRollerShape.Shape.Name = "Rollers"
        End If
        'Call Position Function of the Shape
        ICOneRollerShapePosition = ICOneRollerShape.Position
        'Zero the History
        ICOneRollerShapePosition.Zero()
        'Set Position Offset
        If bIsSphericalRoller = True Then
            ' Spherical rollers start at half the thickness plus dblYPos, and taper rollers at
            ' dblYPos. Cylindrical rollers start at dblBottomOffset, so in the CreateRU example a
            ' 14-high roller runs from 3 to 17 of 20.
            ICOneRollerShapePosition.PosZ = ICOneRollerShapePosition.PosZ + ((tRollerData.dblBearingThickness / 2) + tRollerData.dblYPos)
        ElseIf bIsTaperRoller = True Then
            ICOneRollerShapePosition.PosZ = ICOneRollerShapePosition.PosZ + tRollerData.dblYPos
        Else
            ICOneRollerShapePosition.PosZ = ICOneRollerShapePosition.PosZ + dblBottomOffset
        End If

        ICOneRollerShapePosition.SetShapePosition()

        'Create the Shape History
        ICOneRollerShapeProfile = New ICAOCommon.ICShape
        objProfileHistory = ICOneRollerShape.History
        'Add the Shape on History
        ICOneRollerShapeProfile.Shape = objProfileHistory.Shapes(CType(6, IronCADCOMInterop.EyeShapeTypes)).Add
        ICOneRollerShapePosition = ICOneRollerShapeProfile.Position
        ICOneRollerShapePosition.Zero()
        ICOneRollerShapePosition.SetShapePosition()
        ProfObject = ICOneRollerShapeProfile.Component(15, True)
        ObjComponent = ProfObject.Profile
        ' Each profile spans x from 0 to half the width, so the width fields hold full widths and
        ' are halved here.
        objPath = ObjComponent.Components(CType(3, IronCADCOMInterop.EyeShapeComponentTypes)).Add    'LINE 4 SETTING

        If bIsSphericalRoller = True Then
            objPath.SetStartPoint(0, 0)
            objPath.AddLineTo(tRollerData.dblBaseWidth / 2, 0)
            'Add the Arc over the Ellipse
            objPath.AddArcTo(tRollerData.dblBaseWidth / 2, tRollerData.dblHeight, -tRollerData.dblEllipticalRatio)     'LINE 4 SETTING
            objPath.AddLineTo(0, tRollerData.dblHeight)                                                                 'LINE 1 SETTING
            objPath.AddLineTo(0, 0)
        ElseIf bIsTaperRoller = True Then
            objPath.SetStartPoint(0, 0)
            objPath.AddLineTo(tRollerData.dblBaseWidth / 2, 0)
            objPath.AddLineTo(tRollerData.dblTopWidth / 2, tRollerData.dblHeight)                                        'LINE 1 SETTING
            objPath.AddLineTo(0, tRollerData.dblHeight)
            objPath.AddLineTo(0, 0)
        Else
            objPath.SetStartPoint(0, 0)
            objPath.AddLineTo(dblRollerDiameter / 2, 0)
            objPath.AddLineTo(dblRollerDiameter / 2, dblRollerHeight)                                        'LINE 1 SETTING
            objPath.AddLineTo(0, dblRollerHeight)                                                            'LINE 2 SETTING
            objPath.AddLineTo(0, 0)
        End If

        'Update the Shape
        ICOneRollerShapeProfile.Shape.Update()
        ICOneRollerShapeProfile.Shape.ResetSizeBox()

        'Place the Roller Orientation by Arranging
        ' Each Row by Row

        'Set the Angle Equal to 2 Pi / Number of Ball
        dblAngle = (2 * Math.PI / lngNumber)
        '1ST SINGLE ROW PLACEMENT

        For lngCounter = 1 To lngNumber - 1
            ' Copies fill positions 1 to N-1, and position 0 is left for the original, which is
            ' moved there after the loops. dblAngle is 2π/N, so N = 12 gives 30°. With N = 0 the
            ' step is infinite and this loop runs no times.
            Debug.Print("Single Row " & lngCounter & " of " & lngNumber)

            'Evaluate the Angle
            dblRadius = lngCounter * dblAngle

            ' Spherical and taper rollers sit on a circle of radius dblXPos, are turned by their
            ' placement angle and are tilted by dblAngle. Cylindrical rollers sit at half
            ' dblBearingDiameter and are not rotated.
            If bIsSphericalRoller = True Or bIsTaperRoller = True Then
                dblVoronoiX = (Math.Cos(dblRadius) * tRollerData.dblXPos)
                dblVoronoiY = (Math.Sin(dblRadius) * tRollerData.dblXPos)
            Else
                dblVoronoiX = (Math.Cos(dblRadius) * (dblBearingDiameter / 2))
                dblVoronoiY = (Math.Sin(dblRadius) * (dblBearingDiameter / 2))
            End If

            'Create Single Ball to Start the Process
            'Create a New Shape
            ICRollerCopy = New ICAOCommon.ICShape
            'Clone the Original
            ICRollerCopy.Shape = ICOneRollerShape.Shape.Copy(True)
            'Set the Roller Position
            ICRollerCopyPosition = New ICAOCommon.ICPosition
            'Get the Original Origin
            ICRollerCopyPosition = ICRollerCopy.Position
            'Set oPosition X-Y-pos
            ICRollerCopyPosition.PosX = ICRollerCopyPosition.PosX + dblVoronoiX
            ICRollerCopyPosition.PosY = ICRollerCopyPosition.PosY + dblVoronoiY
            'Call the Procedure for Setting Shape
            ICRollerCopyPosition.SetShapePosition()



            If bIsSphericalRoller = True Or bIsTaperRoller = True Then
                ICRollerCopyPosition.Shape.Rotate(CType(3, IronCADCOMInterop.EyePositionAndAnchorComponentVariables), dblRadius)
                ICRollerCopyPosition.Shape.Rotate(CType(2, IronCADCOMInterop.EyePositionAndAnchorComponentVariables), -tRollerData.dblAngle)
            End If
        Next

        'For a Spherical Roller Bearing Configuration
        '2ND DOUBLE ROW PLACEMENT
        If bIsSphericalRoller = True Then
            For lngCounter = 1 To lngNumber

                ' The second row holds N copies at (k + 1/2) steps, staggered half a step from the
                ' first row. k = N lands where k = 0 would, one turn later, so the N positions are
                ' distinct. These copies are flipped and set 2*dblYPos lower, at half the
                ' thickness minus dblYPos, which mirrors the first row about the mid-plane.
                Debug.Print("Double Row " & lngCounter & " of " & lngNumber)

                'Evaluate the Angle
                dblRadius = (lngCounter * dblAngle) + (dblAngle / 2)
                dblVoronoiX = (Math.Cos(dblRadius) * tRollerData.dblXPos)
                dblVoronoiY = (Math.Sin(dblRadius) * tRollerData.dblXPos)

                'Create Single Ball to Start the Process
                'Create a New Shape
                ICRollerCopy = New ICAOCommon.ICShape
                'Clone the Original
                ICRollerCopy.Shape = ICOneRollerShape.Shape.Copy(True)
                'Set the Roller Position
                ICRollerCopyPosition = New ICAOCommon.ICPosition
                'Get the Original Origin
                ICRollerCopyPosition = ICRollerCopy.Position
                'Set oPosition X-Y-pos
                ICRollerCopyPosition.PosX = ICRollerCopyPosition.PosX + dblVoronoiX
                ICRollerCopyPosition.PosY = ICRollerCopyPosition.PosY + dblVoronoiY
                ICRollerCopyPosition.PosZ = ICRollerCopyPosition.PosZ - (2 * tRollerData.dblYPos)
                'Call the Procedure for Setting Shape
                ICRollerCopyPosition.SetShapePosition()
                'Order for the Roller Element 
                ICRollerCopyPosition.Shape.Rotate(CType(1, IronCADCOMInterop.EyePositionAndAnchorComponentVariables), Math.PI)
                ICRollerCopyPosition.Shape.Rotate(CType(3, IronCADCOMInterop.EyePositionAndAnchorComponentVariables), -dblRadius)
                ICRollerCopyPosition.Shape.Rotate(CType(2, IronCADCOMInterop.EyePositionAndAnchorComponentVariables), -tRollerData.dblAngle)
            Next
        End If

        'Evaluate the New Position of the Original
        ICRollerCopyPosition = New ICAOCommon.ICPosition
        ' Every copy above was taken while the original still sat on the axis, and each copy's
        ' offset is added to the position it was copied at. The original is moved to angle zero
        ' only now. Moving it earlier would add the placement radius twice to every copy.
        ICRollerCopyPosition = ICOneRollerShape.Position

        If bIsSphericalRoller = True Or bIsTaperRoller = True Then
            ICRollerCopyPosition.PosX = ICRollerCopyPosition.PosX + tRollerData.dblXPos
        Else
            ICRollerCopyPosition.PosX = ICRollerCopyPosition.PosX + (dblBearingDiameter / 2)
        End If
        'Set the New Position on the Main Shape
        ICRollerCopyPosition.SetShapePosition()

        ' At angle zero the original needs no turn about the axis, only the tilt.
        If bIsSphericalRoller = True Or bIsTaperRoller = True Then
            ICRollerCopyPosition.Shape.Rotate(CType(2, IronCADCOMInterop.EyePositionAndAnchorComponentVariables), -tRollerData.dblAngle)
        End If


        'Dispose the Shape
        ICOneRollerShape = Nothing
        ICOneRollerShapeProfile = Nothing
        ICOneRollerShapePosition = Nothing
        ICRollerCopy = Nothing
        ICRollerCopyPosition = Nothing

    End Sub

#End Region

#End Region

End Module
