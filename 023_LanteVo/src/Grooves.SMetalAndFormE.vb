' Rebuilds the profile of an existing IronCAD shape so that it forms a groove, driven by the class
' fields m_b, m_t, m_r and m_bInner. Each function sizes the shape and takes its first shape
' component's profile. It then empties that profile's curves, recentres it at the origin and draws
' a new closed curve. Last, it sets the primary component's edit handle to automatic, calls Update
' and then ResetSizeBox. CreateSMetal draws a plain circle, while CreateFormaE draws the groove
' cross-section and also makes the shape subtract from the body.
Imports IronCADCOMInterop

Partial Public Class Grooves
    Inherits ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Turns objCyl into a cylinder whose profile is a single circle. The function returns True
    ''' whenever it finishes.
    ''' </summary>
    Private Function CreateSMetal(ByVal objCyl As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean

        Dim iPRO As Object
        Dim iPROProfile As Object
        Dim iPROComp As Object
        Dim iProVar As Object
        Dim iIndex As Integer
        Dim dblPlugout As Double

        dblPlugout = m_b * 3
        dblPlugout = 6
        objCyl.Name = "Groove Cylinder"
        ' An outer groove gets a size box with a half-extent of radius plus m_b. An inner groove
        ' uses dblDiam / 1.5 instead. Both are 2 * iDirection deep.
        If Not m_bInner Then
            InitializeSizebox(objCyl, (dblDiam / 2) + m_b, (dblDiam / 2) + m_b, 2 * iDirection)
        Else
            InitializeSizebox(objCyl, dblDiam / 1.5, dblDiam / 1.5, 2 * iDirection)
        End If


        'from here change on the profile of cylinder
        iPRO = objCyl.Components(EyeShapeComponentTypes.EyeComponentShape).Item(1)

        '!!! it is added because it has been broken always during the update method !!!
        'troviamo il profilo
        iPROProfile = iPRO.Profile
        If iPROProfile.Components(EyeShapeComponentTypes.EyeComponentCurve).Count > 0 Then
            ' The upper bound is read once, and Item(1) is removed on every pass, so the loop
            ' empties the curve collection.
            For iIndex = 1 To iPROProfile.Components(EyeShapeComponentTypes.EyeComponentCurve).Count
                iPROComp = iPROProfile.Components(EyeShapeComponentTypes.EyeComponentCurve).Item(1)
                iPROProfile.Components(EyeShapeComponentTypes.EyeComponentCurve).Remove(iPROComp)
            Next
        End If
        SetShapePosition(iPROProfile, 0, 0, 0)
        iPROComp = iPROProfile.Components(EyeShapeComponentTypes.EyeComponentCurve).Add
        iPROComp.SetStartPoint(0, 0)
        ' The radius is the nominal radius plus the plug-out margin, for example 20 / 2 + 6 = 16.
        iPROComp.AddEllipse(0, 0, (dblDiam / 2) + dblPlugout)

        iProVar = objCyl.Components(EyeShapeComponentTypes.EyeComponentPrimary).Item(1)
        iProVar.Variable(EyeSolidComponentVariables.EyeSolidVarOpEditHandle).Value = EyeActivatedEditHandles.EyeAutoEditHandle
        ' Update applies the new profile before the size box is reset to fit it.
        objCyl.Update()
        objCyl.ResetSizeBox()
        CreateSMetal = True

    End Function


    ''' <summary>
    ''' Turns objHole into a subtracting groove whose profile is a closed section, optionally with a
    ''' chamfered flank.
    ''' </summary>
    Private Function CreateFormaE(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean


        Dim objProf, objComp, objPrimary, objPrimarySecondVar As Object
        Dim dblPlugout As Double
        Dim intIndex As Integer

        dblPlugout = m_b * 3
        dblPlugout = 6
        InitializeSizebox(objHole, (dblDiam / 2) + dblPlugout, (dblDiam / 2) + dblPlugout, m_b)

        ' The callout is stored in the field and also reused as the shape's name.
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & " " & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout

        objComp = objHole.Components(EyeShapeComponentTypes.EyeComponentShape).Item(1)

        objProf = objComp.Profile

        'troviamo il profilo
        If objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Count > 0 Then
            For intIndex = 1 To objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Count
                objPrimary = objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Item(1)
                objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Remove(objPrimary)
            Next
        End If
        SetShapePosition(objProf, 0, 0, 0)

        Dim dblHChamfer As Double

        ' This is the axial run of a 15-degree flank across depth m_t. For example, m_t = 1 gives
        ' 1 / 0.2679 ≈ 3.73.
        dblHChamfer = m_t / Math.Tan(15 * Math.PI / 180)

        objPrimary = objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Add

        If Not m_bInner Then
            ' With dblDiam = 20, m_t = 1, m_b = 5 and iDirection = 1, the curve runs (16,0),
            ' (9,0), (9,1.27), (10,5), (16,5) and back to (16,0).
            objPrimary.SetStartPoint((dblDiam / 2) + dblPlugout, 0)
            objPrimary.AddLineTo((dblDiam / 2) - m_t, 0)
            objPrimary.AddLineTo((dblDiam / 2) - m_t, (m_b - dblHChamfer) * iDirection)
            objPrimary.AddLineTo((dblDiam / 2), m_b * iDirection)
            objPrimary.AddLineTo((dblDiam / 2) + dblPlugout, m_b * iDirection)
            objPrimary.AddLineTo((dblDiam / 2) + dblPlugout, 0)
            objPrimary.AddFilletAt(2, m_r)
            objPrimary.AddFilletAt(4, m_r)
        Else
            ' The inner section spans from the axis out to the radius plus m_t. This mirrors the
            ' outer case.
            objPrimary.SetStartPoint(0, 0)
            objPrimary.AddLineTo((dblDiam / 2) + m_t, 0)
            objPrimary.AddLineTo((dblDiam / 2) + m_t, (m_b - dblHChamfer) * iDirection)
            objPrimary.AddLineTo((dblDiam / 2), m_b * iDirection)
            objPrimary.AddLineTo(0, m_b * iDirection)
            objPrimary.AddLineTo(0, 0)
            objPrimary.AddFilletAt(2, m_r)
            objPrimary.AddFilletAt(4, m_r)
        End If

        objPrimarySecondVar = objHole.Components(EyeShapeComponentTypes.EyeComponentPrimary).Item(1)

        objPrimarySecondVar.Variable(EyeSolidComponentVariables.EyeSolidVarOpEditHandle).Value = EyeActivatedEditHandles.EyeAutoEditHandle
        ' The subtract operation type makes the profile cut the groove out of the body.
        objPrimarySecondVar.Variable(EyeSolidComponentVariables.EyeSolidVarPSOpType).value = EyeShapeOperationTypes.eyeSubtract

        objHole.Update()
        objHole.ResetSizeBox()


        CreateFormaE = True

    End Function


End Class
