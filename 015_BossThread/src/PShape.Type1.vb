' Builds a revolved boss-thread solid in the selected part and later rewrites its profile when the
' thread parameters change. CreateBossThreadType1 adds the shape, orients it from the centre and
' direction fields, sketches a stepped half-outline, attaches the thread finish and behaviours,
' and stores it in m_objIShape. UpdateBossThreadType1 works on that stored shape, so it must run
' after Create. Both methods read the same size fields (m_dblD, m_dblL, m_dblP, dblDiamCyl,
' dblLenCyl, dblDiamRout, dblLenROut) and end with SetData.
Imports ICAOCommon
Imports IronCADCOMInterop
Imports System.Environment
Imports System.Runtime.InteropServices

Partial Public Class PShape
    Inherits ICAOCommon.IC2DProjectedThreads

    Public Sub CreateBossThreadType1()

        Dim vectZ As New ICVector4d
        Dim vectS As New ICVector4d
        ' Maps the origin and +Z onto the centre point and the direction; only its axis-angle form
        ' is passed to the shape.
        Dim m As New ICMatrix4d
        Dim V1 As New ICVector4d
        Dim V2 As New ICVector4d
        vectZ.SetPosition(0, 0, 1) 'Creating Vector0 (0,0,1)
        vectS.SetPosition(0, 0, 0) 'Creating Vector1 (0,0,0)
        V1.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
        V2.SetPosition(m_dDirX, m_dDirY, m_dDirZ)
        'Matrix Rotation from Vector0 --> Vector 1
        m.SetRotationFromPtAndVecToPtAndVec(vectS, vectZ, V1, V2)
        Dim x, y, z, a As Double
        m.GetAxisAndAngle(x, y, z, a)


        Dim objParent As Object
        Dim objShape, objProfile, objSketch As Object
        ' New shapes go into the first shape-model component of the selected part.
        objParent = m_objPartSelected.Components(EyeShapeComponentTypes.SC_COMP_SHAPE_MODEL).Item(1)
        objShape = objParent.Shapes(EyeShapeTypes.SC_SHAPE_TREE_CATAGORY_PRIMITIVE).Add
        objShape.name = "BossThread"
        ' Kept so UpdateBossThreadType1 can find this shape again.
        m_objIShape = objShape
        ' Stored with the shape by SetData: the type of the geometry built here, whichever drop
        ' opened the dialog.
        iBossThreadType = 1
        SetShapePosition(objShape, m_dCenterX, m_dCenterY, m_dCenterZ)
        SetShapeRotation(objShape, x, y, z, a)
        SetShapeAnchorRotation(objShape, 0, 0, 0, 0)
        ' Half-width, half-depth and length of the threaded section only, before the profile
        ' exists.
        InitializeSizebox(objShape, m_dblD / 2, m_dblD / 2, m_dblL)
        objProfile = objShape.Components(EyeShapeComponentTypes.SC_COMP_SHAPE_PROFILE).Item(1).profile
        objSketch = objProfile.Components(EyeSketchComponentTypes.SC_SKETCH_COMP_TYPE_SKETCHED_PRIMITIVES).Add
        ' Half-profile from the axis outward: a plain cylinder, then a relief step, then the major
        ' diameter up to the top at dblLenCyl + dblLenROut + m_dblL, and back to the axis.
        objSketch.SetStartPoint(0, 0)
        objSketch.AddLineTo(dblDiamCyl / 2, 0)
        objSketch.AddLineTo(dblDiamCyl / 2, dblLenCyl)
        objSketch.AddLineTo(dblDiamRout / 2, dblLenCyl)
        objSketch.AddLineTo(dblDiamRout / 2, dblLenCyl + dblLenROut)
        objSketch.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut)
        ' In English units a non-zero m_dblP is read as threads per inch, so 20 gives 1/20 = 0.05
        ' in, converted to page units. Otherwise m_dblP is already the pitch. The zero check
        ' avoids dividing by zero.
        Dim dblPitch As Double = If(m_bIsEnglisUnit AndAlso m_dblP <> 0, Utils.InchesToPageUnits(m_objPage, 1 / m_dblP), m_dblP)
        ' A non-zero m_intSm cuts a half-pitch chamfer at the top edge. With a radius of 5 and a
        ' pitch of 1.5, the outline runs to (5, top − 0.75), then (4.25, top), then (0, top).
        If m_intSm = 0 Then
            ' The point is given twice so both branches add the same number of points, which keeps
            ' the variable indices written by Update the same.
            objSketch.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut + m_dblL)
            objSketch.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut + m_dblL)
            objSketch.AddLineTo(0, dblLenCyl + dblLenROut + m_dblL)
        Else
            objSketch.AddLineTo(m_dblD / 2, dblLenCyl + dblLenROut + m_dblL - dblPitch / 2)
            objSketch.AddLineTo(m_dblD / 2 - dblPitch / 2, dblLenCyl + dblLenROut + m_dblL)
            objSketch.AddLineTo(0, dblLenCyl + dblLenROut + m_dblL)
        End If
        ' Rounds corners 4 and 6 of the sketch with a 0.9 mm radius converted to page units.
        objSketch.AddFilletAt(4, MillimetersToPageUnits(m_objPage, 0.9))
        objSketch.AddFilletAt(6, MillimetersToPageUnits(m_objPage, 0.9))
        ' The shape is updated first so the form component read below reflects the new profile.
        objShape.Update()
        objShape.ResetSizeBox()
        Dim extTake As Object
        extTake = objShape.Components(EyeShapeComponentTypes.SC_COMP_SHAPE_FORM).Item(1)
        extTake.Variable(EyeSolidComponentVariables.SC_SOLID_VAR_CORNER_TYPE).Value = EyeActivatedEditHandles.SC_EDIT_NA

        Dim tempX As Double
        Dim tempY As Double
        Dim tempZ As Double
        ' The finish is placed at the major radius and halfway up the threaded length, in the
        ' units PageUnitsToCent returns.
        tempX = PageUnitsToCent(m_objPartSelected.page, m_dblD / 2)
        tempY = tempX
        tempZ = PageUnitsToCent(m_objPartSelected.page, dblLenCyl + dblLenROut + m_dblL / 2)

        SetSurfaceFinishThread(objShape, _
                               tempX, tempY, tempZ, _
                               m_dblD, m_dblP)

        objShape.Update()
        objShape.ResetSizeBox()

        ' Connect the behaviors
        Call SetShapeBehavior(objShape)
        Call SetMoveBehavior(objShape)
        Call SetData()
        ' The part and page are refreshed so the new solid shows.
        m_objPartSelected.update()
        m_objPartSelected.page.update()

    End Sub

    Public Sub UpdateBossThreadType1()

        Dim objSketch As Object = Nothing
        Dim objProfileComp As Object = m_objIShape.Components(EyeShapeComponentTypes.SC_COMP_SHAPE_PROFILE).Item(1)
        Dim objProfile As Object = objProfileComp.Profile
        ' The loop stops at the first sketch that is not a construction or auto sketch, or that
        ' has more than six curves. VB gives And priority over Or here. If no sketch matches, the
        ' last one is used. If there are none, objSketch stays Nothing.
        For i As Integer = 1 To objProfile.Components(EyeSketchComponentTypes.SC_SKETCH_COMP_TYPE_SKETCHED_PRIMITIVES).Count
            objSketch = objProfile.Components(EyeSketchComponentTypes.SC_SKETCH_COMP_TYPE_SKETCHED_PRIMITIVES).Item(i)
            If objSketch.Construction <> EyeScalarBTypes.SC_TRUE And objSketch.Construction <> EyeScalarBTypes.SC_AUTO_EXISTING_SKETCH And objSketch.Construction <> EyeScalarBTypes.SC_AUTO_CREATED_SKETCH Or objSketch.NumberOfCurves > 6 Then Exit For
        Next

        If objSketch Is Nothing Then Exit Sub
        ' Variable(1, n) and Variable(2, n) are the radial and axial coordinates of point n.
        ' Indices 0–10 repeat (dblDiamRout/2, dblLenCyl) and (dblDiamRout/2, dblLenCyl +
        ' dblLenROut), so they do not match Create's nine points one-for-one. Change both methods
        ' together.
        objSketch.Variable(1, 0).Value = 0
        objSketch.Variable(2, 0).Value = 0
        objSketch.Variable(1, 1).Value = dblDiamCyl / 2
        objSketch.Variable(2, 1).Value = 0
        objSketch.Variable(1, 2).Value = dblDiamCyl / 2
        objSketch.Variable(2, 2).Value = dblLenCyl
        objSketch.Variable(1, 3).Value = dblDiamRout / 2
        objSketch.Variable(2, 3).Value = dblLenCyl
        objSketch.Variable(1, 4).Value = dblDiamRout / 2
        objSketch.Variable(2, 4).Value = dblLenCyl
        objSketch.Variable(1, 5).Value = dblDiamRout / 2
        objSketch.Variable(2, 5).Value = dblLenCyl + dblLenROut
        objSketch.Variable(1, 6).Value = dblDiamRout / 2
        objSketch.Variable(2, 6).Value = dblLenCyl + dblLenROut
        objSketch.Variable(1, 7).Value = m_dblD / 2
        objSketch.Variable(2, 7).Value = dblLenCyl + dblLenROut
        ' Same pitch rule and chamfer choice as in Create.
        Dim dblPitch As Double = If(m_bIsEnglisUnit AndAlso m_dblP <> 0, Utils.InchesToPageUnits(m_objPage, 1 / m_dblP), m_dblP)
        If m_intSm = 0 Then
            objSketch.Variable(1, 8).Value = m_dblD / 2
            objSketch.Variable(2, 8).Value = dblLenCyl + dblLenROut + m_dblL
            objSketch.Variable(1, 9).Value = m_dblD / 2
            objSketch.Variable(2, 9).Value = dblLenCyl + dblLenROut + m_dblL
            objSketch.Variable(1, 10).Value = 0
            objSketch.Variable(2, 10).Value = dblLenCyl + dblLenROut + m_dblL
        Else
            objSketch.Variable(1, 8).Value = m_dblD / 2
            objSketch.Variable(2, 8).Value = dblLenCyl + dblLenROut + m_dblL - dblPitch / 2
            objSketch.Variable(1, 9).Value = m_dblD / 2 - dblPitch / 2
            objSketch.Variable(2, 9).Value = dblLenCyl + dblLenROut + m_dblL
            objSketch.Variable(1, 10).Value = 0
            objSketch.Variable(2, 10).Value = dblLenCyl + dblLenROut + m_dblL
        End If
        Dim tempX As Double
        Dim tempY As Double
        Dim tempZ As Double
        tempX = PageUnitsToCent(m_objPartSelected.page, m_dblD / 2)
        tempY = tempX
        tempZ = PageUnitsToCent(m_objPartSelected.page, dblLenCyl + dblLenROut + m_dblL / 2)

        SetSurfaceFinishThread(m_objIShape, _
                               tempX, tempY, tempZ, _
                               m_dblD, m_dblP)
        ' Only the shape is refreshed here, not the part or page.
        m_objIShape.Update()
        m_objIShape.ResetSizeBox()

        Call SetData()

    End Sub
    ''' <summary>
    ''' Converts a value from the page's current length units to centimetres.
    ''' </summary>
    Private Function convertToCentimeters(ByVal dblValue As Double) As Double
        Dim unitUtil As New UnitUtils
        Dim iPkgUnits As Long

        iPkgUnits = unitUtil.GetPageLengthUnits(m_objPage)
        convertToCentimeters = _
            unitUtil.ConvertUnits(m_objPage, _
                                  dblValue, _
                                  iPkgUnits, _
                                  UnitUtils.ICUnit.IC_UNIT_CENTIMETERS)

    End Function
    Private Sub setTaperReshape(ByVal objShape As Object, ByVal dAngle As Double)
        Dim objextTake As Object
        objextTake = objShape.Components(EyeShapeComponentTypes.SC_COMP_SHAPE_FORM).Item(1)

        ''set revolve variable
        objextTake.Variable(EyeSolidComponentVariables.SC_SOLID_VAR_ANGLE1).Value = -dAngle
    End Sub
End Class
