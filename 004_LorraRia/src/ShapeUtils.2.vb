' Joins the body shapes of several selected assemblies into one new assembly when they are
' dropped, but only after a licence check passes. OnDragDropJoinShapes finds the app object from
' the late-bound drag-drop hook, verifies the licence, and then hands the hook to
' JoinSelectedShapes. JoinSelectedShapes reads the page selection and passes it to JoinShapes.
' JoinShapes builds the new assembly next to the first selection and copies each valid child into
' it, along with its solid state and frame position. Unless the right button was down, it then
' deletes the source assemblies.
Option Explicit On

Imports System.Math
Imports IronCADCOMInterop
Imports MelneTo

Partial Public Class ShapeUtils


#Region "DragDrop Join Shapes"
    Public Sub OnDragDropJoinShapes(ByVal pDragDropHook As Object)

        Dim x As New IPROMain.IPROLic
        Dim lReturn As Long, lExceed As Long
        Dim objApp As Object, pZApp As interop.ICApiIronCAD.IZBaseApp = Nothing, bVerifyOk As Boolean = False

        ' Everything on the hook is late-bound, so the hook must expose application, page and
        ' RightButtonDown, or a runtime error is raised.
        objApp = pDragDropHook.application
        ' Each lookup has its own Try, so a missing property just leaves pZApp as Nothing. The
        ' second lookup runs only when the first gives nothing.
        Try
            pZApp = CType(objApp.ZIronCADApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception
            ' NO zBase app
        End Try
        Try
            If pZApp Is Nothing Then pZApp = CType(objApp.ZInovateApp, interop.ICApiIronCAD.IZBaseApp)
        Catch ex As Exception
            ' No Zbase app!!!!
        End Try

        ' There are two licence paths. For the add-in, a result other than the two licence types
        ' listed leaves bVerifyOk False.
        If x.IsIronCADAddinVersion = True Then
            x.SilentMode = False
            Select Case x.VerifyIronCADAddInLicense(pZApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPROAddinLicense
                    bVerifyOk = True
                Case IPROMain.IPROLic.LicenseAddinType.IPROStandaloneLicense
                    bVerifyOk = True
            End Select
        Else
            x.SilentMode = False
            ' The licence file is read from the application folder. lExceed is filled by the call,
            ' and the check passes only when lReturn minus lExceed equals the fixed constant on
            ' the next line.
            lReturn = x.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", lExceed)
            If lReturn - lExceed <> 15061985 Then
                bVerifyOk = False
            Else
                bVerifyOk = True
            End If
        End If

        x = Nothing
        ' A failed check ends the drop silently, without joining anything or showing a message.
        If bVerifyOk = False Then Exit Sub
        JoinSelectedShapes(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub JoinSelectedShapes(ByVal pDragDropHook As Object)
        Dim objPage, colSelectedShapes
        objPage = pDragDropHook.page

        ' The COM collection is 1-based, so Item(1) further down is the first selected shape.
        colSelectedShapes = objPage.SelectedItems(EyeSelectedItemsTypes.eyeSelectedItemsTypesShape)

        If colSelectedShapes.count > 0 Then

            ' Only the first selected shape is tested here. Any non-assembly shapes later in the
            ' selection are skipped by the loop in JoinShapes.
            If colSelectedShapes.Item(1).Type = EyeShapeTypes.eyeShapeTypesAssembly Then

                ' RightButtonDown becomes bCopy. A right-button drop keeps the original
                ' assemblies, and any other drop deletes them after the join.
                Call JoinShapes(colSelectedShapes, pDragDropHook.RightButtonDown)

            End If

        End If

    End Sub

    Private Sub JoinShapes(ByVal objShapesSelected As Object, ByVal bCopy As Boolean)

        Dim objSceneUtils As New ICAOCommon.SceneUtils
        Dim objParentShape, objShapeHistory
        Dim objNewAssembly, objSolidComponent
        Dim objSourceAssembly, objDestinationAssembly
        Dim iCount As Integer, iSubCounter As Integer, iSolidState As Integer, iSolidState2 As Integer
        Dim objPosition As New ICAOCommon.ICPosition

        ' The new assembly is added to the history of the first selection's parent, so it sits at
        ' the same level in the scene as that shape.
        objParentShape = objSceneUtils.GetShapeParent(objShapesSelected.Item(1))

        objShapeHistory = objSceneUtils.GetShapeHistory(objParentShape)

        objNewAssembly = objShapeHistory.Shapes(EyeShapeTypes.eyeShapeTypesAssembly).Add

        ' The new assembly takes the first selection's position, which gives the joined parts a
        ' common reference frame.
        objPosition.GetPositionFromShape(objShapesSelected.Item(1))

        objPosition.Shape = objNewAssembly

        objPosition.SetShapePosition()

        copyMoveBehavior(objShapesSelected.Item(1), objNewAssembly)

        ' Every inserted child goes into this first body component of the new assembly.
        objSolidComponent = objNewAssembly.Components(EyeShapeComponentTypes.eyeShapeComponentTypesBody).Item(1)

        ' The loop visits each selected assembly and then each child of its body, so children of
        ' several assemblies end up as siblings.
        For iCount = 1 To objShapesSelected.Count
            If objShapesSelected.Item(iCount).Type = EyeShapeTypes.eyeShapeTypesAssembly Then
                iSolidState = getShapeSolidState(objShapesSelected.Item(iCount))
                objSourceAssembly = objShapesSelected.Item(iCount).Components(EyeShapeComponentTypes.eyeShapeComponentTypesBody).Item(1)
                For iSubCounter = 1 To objSourceAssembly.Shapes.Count
                    If isThisIShapeValid(objSourceAssembly.Shapes.Item(iSubCounter)) Then
                        ' InsertShape returns the inserted copy, and the source child's solid
                        ' state is then applied to that copy.
                        objDestinationAssembly = objSolidComponent.InsertShape(objSourceAssembly.Shapes.Item(iSubCounter))
                        iSolidState2 = getShapeSolidState(objSourceAssembly.Shapes.Item(iSubCounter))
                        setShapeSolidState(objDestinationAssembly, iSolidState2)
                        ' objPosition still holds the values from the earlier position work, so it is
                        ' cleared before it receives this part's values.
                        objPosition.Zero()
                        ' The frame variables are written from objPosition only when
                        ' setShapePosition returns True. Otherwise the inserted shape keeps the
                        ' frame that InsertShape gave it.
                        If setShapePosition(objShapesSelected.Item(iCount), objNewAssembly, objSourceAssembly.Shapes.Item(iSubCounter), objPosition) Then

                            With objDestinationAssembly.Components(EyeShapeComponentTypes.eyeShapeComponentTypesFrame).Item(1)
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariablePosX).Value = objPosition.PosX
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariablePosY).Value = objPosition.PosY
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariablePosZ).Value = objPosition.PosZ
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariableRotX).Value = objPosition.RotX
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariableRotY).Value = objPosition.RotY
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariableRotZ).Value = objPosition.RotZ
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariableRotAngle).Value = objPosition.RotAngle
                                .Variable(EyePositionAndAnchorComponentVariables.eyePositionAndAnchorVariableMirror).Value = objPosition.Mirror
                            End With

                        End If
                    End If
                Next
            End If
        Next
        ' The new assembly is updated once, after all insertions and before any source is deleted.
        objNewAssembly.Update()
        If bCopy = False Then
            ' Walk backwards so that, if deleting a shape shrinks the selection collection, the
            ' indices still to be visited stay valid. Only the assemblies that were joined are
            ' removed here; shapes the join loop skipped are kept.
            For iCount = objShapesSelected.Count To 1 Step -1
                If objShapesSelected.Item(iCount).Type = EyeShapeTypes.eyeShapeTypesAssembly Then
                    objSceneUtils.DeleteShape(objShapesSelected.Item(iCount))
                End If
            Next
        End If

        objSceneUtils = Nothing
        objPosition = Nothing

    End Sub

    ''' <summary>
    ''' Only the move-to-floor flag is carried over. Nothing happens when the source has no
    ''' behaviour component, and an existing component on the destination is reused rather than
    ''' duplicated.
    ''' </summary>
    Private Sub copyMoveBehavior(ByVal objSrcShape As Object, ByVal objDestShape As Object)

        If objSrcShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesBehavior).Count > 0 Then

            Dim objSrcBehavior As Object
            Dim objDestBehavior As Object
            objSrcBehavior = objSrcShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesBehavior).Item(1)
            If objDestShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesBehavior).Count = 0 Then
                ' must create the component first
                objDestBehavior = objDestShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesBehavior).Add
            Else
                objDestBehavior = objDestShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesBehavior).Item(1)
            End If
            objDestBehavior.Variable(EyeBehaviorComponentVariables.eyeBehaviorVariableIsMoveToFloor).Value = objSrcBehavior.Variable(EyeBehaviorComponentVariables.eyeBehaviorVariableIsMoveToFloor).Value()

        End If

    End Sub

    ' get the solid status of a shape.
    ' if the shape is an assembly extrusion, frame or revolute we will return the component
    ' if not then we just return the solid component status
    Private Function getShapeSolidState(ByVal objShape As Object) As Integer
        ' Only the first component of the chosen kind is read. If the type matches no branch, the
        ' component stays Nothing and the function returns 0, the default of iReturn.
        Dim objSolidComponent As Object
        Dim iReturn As Integer
        objSolidComponent = Nothing
        ' Or does not short-circuit, so all three type comparisons run even after an earlier one
        ' matches.
        If objShape.Type = CType(5, EyeShapeTypes) Or _
            objShape.Type = CType(6, EyeShapeTypes) Or _
            objShape.Type = CType(4, EyeShapeTypes) Then
            objSolidComponent = (objShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesSolid).Item(1))
        ElseIf objShape.Type = EyeShapeTypes.eyeShapeTypesExtrude Then
            objSolidComponent = (objShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesExtrude).Item(1))
        ElseIf objShape.Type = EyeShapeTypes.eyeShapeTypesAssembly Then
            ' Assemblies read a component given by a raw number rather than a named enum member,
            ' unlike the other branches.
            objSolidComponent = objShape.Components(CType(12, EyeShapeComponentTypes)).Item(1)
        ElseIf objShape.Type = EyeShapeTypes.eyeShapeTypesRevolute Then
            objSolidComponent = (objShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypesRevolute).Item(1))
        End If
        ' The state is read only when a component was found, so unlisted shape types never touch
        ' Variable.
        If objSolidComponent Is Nothing = False Then
            iReturn = objSolidComponent.Variable(EyeSolidComponentVariables.eyeSolidVariableState).value
        End If
        getShapeSolidState = iReturn
    End Function

#End Region

End Class
