' Rebuilds a boss thread solid and an optional run-out cylinder inside the first child of the
' selected part, picking one of four cases from the run-out flag and from whether the run-out
' shape already exists. Before branching, any existing profile geometry of the boss shape is
' removed. The run-out cylinder is then created, moved or deleted. The boss shape is placed at the
' stored center and direction and rebuilt through CreaBossThread, SetData and setTaperReshape.
' Both shape fields persist between calls, so later calls reuse the shapes instead of adding new
' ones.
#Region " Option statements "

Option Strict Off
Option Explicit On
Option Infer Off

#End Region

#Region " Imports statements "

Imports IronCADCOMInterop.EyeShapeComponentTypes
Imports IronCADCOMInterop.EyeShapeTypes
Imports IronCADCOMInterop.EyeProfileSketcherGeometryTypes
Imports IronCADCOMInterop.EyeShapeStandardComponentFamilies
Imports IronCADCOMInterop.EyeShapeComponentVariables
Imports IronCADCOMInterop.EyeMoveBehaviorTypes
Imports IronCADCOMInterop.EyeBehaviorComponentVariables
Imports IronCADCOMInterop.EyePartVariableOrigins
Imports ICAOCommon

#End Region

Partial Public Class PShape

    ''' <summary>
    ''' Returns True when the chosen branch finishes; any exception is swallowed and gives False,
    ''' leaving whatever changes were already made in place.
    ''' </summary>
    Public Function updateBossThreadShape() As Boolean
        ' With the run-out off, its length and m_dG2 are zeroed, so later data and geometry steps
        ' see no run-out.
        If m_bCreateRunOut = False Then
            m_dG2 = 0.0
            m_dLenRunOut = 0.0
        End If
        Try
            'updates the 2 shapes
            If (m_objIShape) IsNot Nothing Then
                ' The boss geometry is rebuilt from scratch each call, so the profile of its first
                ' outline component is emptied first.
                Dim objProfie As Object = m_objIShape.Components(EyeOutlineShapeComponent).Item(1).profile
                'remove geometric elements
                If objProfie.Components(CType(3, IronCADCOMInterop.EyeShapeComponentTypes)).Count > 0 Then
                    ' The count is read once and Item(1) is removed each pass, because removing an
                    ' element shifts the 1-based indices down; for 5 elements, 5 passes each take
                    ' the current first.
                    Dim lngNumShapes As Integer = objProfie.Components(CType(3, IronCADCOMInterop.EyeShapeComponentTypes)).Count
                    For i As Integer = 1 To lngNumShapes
                        objProfie.Components(CType(3, IronCADCOMInterop.EyeShapeComponentTypes)).Remove(objProfie.Components(CType(3, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1))
                    Next
                End If

            End If
            'CREATE ALSO THE RUNOUT
            If m_bCreateRunOut = True And m_objRunOutIShape Is Nothing Then
                'get again also the runout shape
                'get the orientation of the JAM cylinder and rotate the ISHape in the same way
                Dim varFromVec As ICVector4d = New ICVector4d()
                Dim varFromPt As ICVector4d = New ICVector4d()
                Dim oICMatrix4d As ICMatrix4d = New ICMatrix4d()
                Dim varToPt As ICVector4d = New ICVector4d()
                Dim varToVec As ICVector4d = New ICVector4d()
                ' The rotation maps the origin and +Z onto the stored center and thread direction,
                ' and only its axis and angle are kept; for direction (0, 0, 1) the rotation is
                ' the identity with angle 0. Position is applied separately.
                varFromVec.SetPosition(0, 0, 1)
                varFromPt.SetPosition(0, 0, 0)
                varToPt.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
                varToVec.SetPosition(m_dDirX, m_dDirY, m_dDirZ)
                oICMatrix4d.SetRotationFromPtAndVecToPtAndVec(varFromPt, varFromVec, varToPt, varToVec)
                Dim arbitraryAxisRotX As Double, arbitraryAxisRotY As Double, arbitraryAxisRotZ As Double, arbitraryAxisAngle As Double
                oICMatrix4d.GetAxisAndAngle(arbitraryAxisRotX, arbitraryAxisRotY, arbitraryAxisRotZ, arbitraryAxisAngle)

                ' The first child of the selected part hosts both the run-out cylinder and the
                ' boss cone.
                Dim objJAMIShape As Object = m_objPartSelected.Components(EyeListChildren).Item(1)

                ' Storing the new cylinder in the field sends the next call with the run-out on
                ' into the move branch instead of creating another.
                m_objRunOutIShape = objJAMIShape.Shapes(EyeCylinderShape).Add()
                m_objRunOutIShape.name = "RunOut"

                'position
                SetShapePosition(m_objRunOutIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
                'rotation
                SetShapeRotation(m_objRunOutIShape, arbitraryAxisRotX, arbitraryAxisRotY, arbitraryAxisRotZ, arbitraryAxisAngle)
                ' Anchor rotation is zeroed so the shape's orientation comes only from the
                ' axis-angle rotation above.
                SetShapeAnchorRotation(m_objRunOutIShape, 0, 0, 0, 0)

                updateRunOutShape()
                SetShapeBehavior(m_objRunOutIShape)
                SetMoveBehavior(m_objRunOutIShape)
                'update Shape
                m_objPartSelected.update()
                m_objPartSelected.page.update()
                'check
                If m_objIShape Is Nothing Then
                    'retrieve the middle shape
                    m_objIShape = objJAMIShape.Shapes(EyeConeShape).Add()
                    ' Anchor position is zeroed only for a newly added cone; an existing boss
                    ' shape keeps its anchor.
                    SetShapeAnchorPosition(m_objIShape, 0, 0, 0)
                End If
                ' The name here has no pitch part, unlike the name built in the no-run-out branch.
                m_objIShape.name = "BossThread " & m_strThreadLabel & m_dblD

                SetShapeAnchorRotation(m_objIShape, 0, 0, 0, 0)
                SetShapePosition(m_objIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
                SetShapeRotation(m_objIShape, arbitraryAxisRotX, arbitraryAxisRotY, arbitraryAxisRotZ, arbitraryAxisAngle)

                ' After rotation, the boss is shifted along Z by the run-out length in
                ' centimeters, so it sits past the run-out cylinder instead of overlapping it.
                m_objIShape.shift(0, 0, ConvertToCentimeters(m_dLenRunOut), False)
                ' The thread is built before run-out and shape data are written, and taper is
                ' applied last, on the rebuilt shape.
                CreaBossThread()
                SetRunOutData()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)
                m_objIShape.update()
                m_objIShape.page.update()
                SetShapeBehavior(m_objIShape)
                SetMoveBehavior(m_objIShape)
                'update Shape
                m_objPartSelected.update()
                m_objPartSelected.page.update()
            ElseIf (m_bCreateRunOut = True And m_objRunOutIShape Is Nothing = False) Then
                'updates only the shape
                'no need to create it, we move it...
                updateRunOutShape()
                ' The existing cylinder is resized and its data rewritten; its position and
                ' rotation are left as they are.
                SetRunOutData()
                'then, we create the BossThread solid
                'retrieves the current rotation of the runoutshape using the concept of the arbitrary axis and angle
                Dim varFromVec As ICVector4d = New ICVector4d()
                Dim varFromPt As ICVector4d = New ICVector4d()
                Dim oICMatrix4d As ICMatrix4d = New ICMatrix4d()
                Dim varToPt As ICVector4d = New ICVector4d()
                Dim varToVec As ICVector4d = New ICVector4d()
                varFromVec.SetPosition(0, 0, 1)
                varFromPt.SetPosition(0, 0, 0)

                varToPt.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
                varToVec.SetPosition(m_dDirX, m_dDirY, m_dDirZ)
                oICMatrix4d.SetRotationFromPtAndVecToPtAndVec(varFromPt, varFromVec, varToPt, varToVec)

                Dim arbitraryAxisRotX As Double, arbitraryAxisRotY As Double, arbitraryAxisRotZ As Double, arbitraryAxisAngle As Double
                oICMatrix4d.GetAxisAndAngle(arbitraryAxisRotX, arbitraryAxisRotY, arbitraryAxisRotZ, arbitraryAxisAngle)

                Dim currPosX As Double, currPosY As Double, currPosZ As Double

                ' The boss's move mode is set to user mode before it is repositioned;
                ' SetMoveBehavior below puts it back afterwards.
                ResetMoveBehavior(m_objIShape)

                ' The run-out's current position is used instead of the stored center, so the boss
                ' follows the cylinder if the cylinder was moved.
                Utils.GetShapePosition(m_objRunOutIShape, currPosX, currPosY, currPosZ)
                Dim oIVec4Pos As ICVector4d = New ICVector4d()
                ' The boss is placed at the run-out position, turned with the same axis and
                ' angle as the shapes, then shifted along its Z by the run-out length, as on create.
                oIVec4Pos.SetPosition(currPosX, currPosY, currPosZ)

                'Set position and rotation on the cylinder
                SetShapePosition(m_objIShape, oIVec4Pos.X, oIVec4Pos.Y, oIVec4Pos.Z)
                SetShapeRotation(m_objIShape, arbitraryAxisRotX, arbitraryAxisRotY, arbitraryAxisRotZ, arbitraryAxisAngle)
                ' The same run-out-length shift as in the create branch keeps the boss just beyond
                ' the cylinder.
                m_objIShape.shift(0, 0, ConvertToCentimeters(m_dLenRunOut), False)


                'update
                SetMoveBehavior(m_objRunOutIShape)
                ' Here the boss is rebuilt after the run-out behavior is restored, and no explicit
                ' update of the boss shape follows, only the part and page updates.
                CreaBossThread()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)
                SetShapeBehavior(m_objIShape)
                SetMoveBehavior(m_objIShape)
                'update Shape
                m_objPartSelected.update()
                m_objPartSelected.page.update()
            ElseIf (m_bCreateRunOut = False And m_objRunOutIShape Is Nothing = False) Then
                'We must not create but only delete the shape
                'get the position of the shape
                Dim currPosX As Double, currPosY As Double, currPosZ As Double

                ' The boss takes over the run-out's position, so removing the cylinder does not
                ' leave the boss offset; no shift is applied because the run-out length is now
                ' zero.
                Utils.GetShapePosition(m_objRunOutIShape, currPosX, currPosY, currPosZ)
                Utils.SetShapePosition(m_objIShape, currPosX, currPosY, currPosZ)

                'delete the runoutshape and set the value
                Dim oSceneUtils As New SceneUtils
                ' Deleting the shape and clearing the field makes a later call with the run-out on
                ' take the create branch again.
                oSceneUtils.DeleteShape(m_objRunOutIShape)
                oSceneUtils = Nothing
                m_objRunOutIShape = Nothing
                CreaBossThread()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)
                m_objIShape.update()
                m_objIShape.page.update()
                ' Only the boss gets its move mode set, because the cylinder is gone.
                SetMoveBehavior(m_objIShape)

                'update Shape
                m_objPartSelected.update()
                m_objPartSelected.page.update()
            ElseIf (m_bCreateRunOut = False And m_objRunOutIShape Is Nothing) Then
                Dim varFromVec As ICVector4d = New ICVector4d()
                Dim varFromPt As ICVector4d = New ICVector4d()
                Dim oICMatrix4d As ICMatrix4d = New ICMatrix4d()
                Dim varToPt As ICVector4d = New ICVector4d()
                Dim varToVec As ICVector4d = New ICVector4d()

                ' A boss shape is created only when missing; an existing one keeps its current
                ' position and rotation.
                If m_objIShape Is Nothing = True Then
                    varFromVec.SetPosition(0, 0, 1)
                    varFromPt.SetPosition(0, 0, 0)
                    varToPt.SetPosition(m_dCenterX, m_dCenterY, m_dCenterZ)
                    varToVec.SetPosition(m_dDirX, m_dDirY, m_dDirZ)
                    oICMatrix4d.SetRotationFromPtAndVecToPtAndVec(varFromPt, varFromVec, varToPt, varToVec)
                    Dim arbitraryAxisRotX As Double, arbitraryAxisRotY As Double, arbitraryAxisRotZ As Double, arbitraryAxisAngle As Double
                    oICMatrix4d.GetAxisAndAngle(arbitraryAxisRotX, arbitraryAxisRotY, arbitraryAxisRotZ, arbitraryAxisAngle)
                    m_objIShape = m_objPartSelected.Components(EyeListChildren).Item(1).Shapes(EyeConeShape).Add()
                    SetShapePosition(m_objIShape, m_dCenterX, m_dCenterY, m_dCenterZ)
                    SetShapeRotation(m_objIShape, arbitraryAxisRotX, arbitraryAxisRotY, arbitraryAxisRotZ, arbitraryAxisAngle)
                    SetShapeAnchorRotation(m_objIShape, 0, 0, 0, 0)
                    SetShapeAnchorPosition(m_objIShape, 0, 0, 0)
                End If
                ' Str$ adds a leading space for positive numbers, which Trim$ removes: label "M",
                ' D 10, P 1.5 gives "BossThread M10x1.5". Other labels use the diameter string, so
                ' label "G" with diameter "1/2" gives "BossThread G1/2x1.5".
                Dim ShapeName As Object = "BossThread " & m_strThreadLabel & Trim$(Str$(m_dblD)) & "x" & Trim$(Str$(m_dblP))
                If m_strThreadLabel <> "M" Then ShapeName = "BossThread " & m_strThreadLabel & m_strThreadDiam & "x" & Trim$(Str$(m_dblP))
                m_objIShape.name = ShapeName
                CreaBossThread()
                SetData()
                setTaperReshape(m_objIShape, m_dTaperAngle)
                m_objIShape.update()
                m_objIShape.page.update()
            End If

            ' Reached only when no step above threw.
            updateBossThreadShape = True

        Catch ex As Exception
            updateBossThreadShape = False
        End Try

        Return updateBossThreadShape
    End Function

    ''' <summary>
    ''' Gets or adds the shape's first behavior component, sets its move mode to 4, then nudges the
    ''' shape.
    ''' </summary>
    Private Sub SetMoveBehavior(ByVal objShape As Object)

        Dim objBehav As Object

        If (objShape.Components(EyeBehaviorComponent).Count = 0) Then
            objBehav = objShape.Components(EyeBehaviorComponent).Add()
        Else
            objBehav = objShape.Components(EyeBehaviorComponent).Item(1) ' return the first linear behavior
        End If
        ' The value 4 is written directly as the mode, while ResetMoveBehavior uses EyeMoveUser.
        objBehav.Variable(EyeMoveBehaviorMode).Value = 4

        ' The shape moves one unit along X and back, so it ends where it started, with the move
        ' made after the new mode is set.
        objShape.Shift(1, 0, 0, True)
        objShape.Shift(-1, 0, 0, True)

    End Sub
    ''' <summary>
    ''' Same steps as SetMoveBehavior, but the mode written is EyeMoveUser; it runs before the boss
    ''' is repositioned in the move branch.
    ''' </summary>
    Private Sub ResetMoveBehavior(ByVal objShape As Object)

        Dim objBehav As Object

        If (objShape.Components(EyeBehaviorComponent).Count = 0) Then
            objBehav = objShape.Components(EyeBehaviorComponent).Add()
        Else
            objBehav = objShape.Components(EyeBehaviorComponent).Item(1) ' return the first linear behavior
        End If
        objBehav.Variable(EyeMoveBehaviorMode).Value = EyeMoveUser

        objShape.Shift(1, 0, 0, True)
        objShape.Shift(-1, 0, 0, True)


    End Sub

End Class
