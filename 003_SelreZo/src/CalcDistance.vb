' Measures distances in the active scene by running ray tests from a point and reading back the
' hit points. calcDistance casts a wide ray from a part's global position along its normal and
' returns the nearest qualifying hit on another element. calcPointDistance casts a thin ray from a
' given point and returns the farthest qualifying hit on one chosen element. Both get the
' application object with a fallback and build the ray through the math utility. Each hit is
' mapped back to a global point by getGlobalHitPoint, which finds the hit's tree shape with
' XformIZElementToTShape and findTShapeInScene. The position, rotation and hit-point helpers all
' compose SizeboxToParentTransform matrices upward through GetShapeParent until they reach a shape
' whose SystemID is 0.
Imports ICAOCommon.GeomUtils
Imports interop

Module CalcDistance
    ''' <summary>
    ''' Returns -1 when no application object is found or RayTest gives no array, and 0 when the
    ''' array holds no qualifying hit. Otherwise it returns the smallest distance between the ray
    ''' point and a qualifying hit point. A hit qualifies when it lies on an element other than the
    ''' part itself. Its direction from the part must be under 45 from the part normal by
    ''' AngleBetween and not antiparallel to it. Its distance must also round above zero at three
    ''' decimals.
    ''' </summary>
    Public Function calcDistance(ByVal objPart As Object) As Double

        ' fin a point that is then center of sizebox
        Dim pMathPoint As ICApiIronCAD.ZMathPoint
        Dim pMathVector As ICApiIronCAD.ZMathVector
        Dim px As Double
        Dim py As Double
        Dim pz As Double
        Dim dx As Double
        Dim dy As Double
        Dim dz As Double

        Dim pRayTestContext = New ICApiIronCAD.ZRayTestContext()
        Dim pRayTestResult As ICApiIronCAD.IZRayTestResult = Nothing

        Dim pRayTestEntityResult As ICApiIronCAD.IZRayTestEntityResult ' to remove at end only for debug
        Dim pIZSceneDocUtility As ICApiIronCAD.IZSceneDocUtility
        Dim pIZArray As ICApiIronCAD.IZArray
        Dim pIZMathUtility As ICApiIronCAD.IZMathUtility = Nothing
        Dim pNormal As New ICAOCommon.ICVector4d
        Dim pDirection As New ICAOCommon.ICVector4d
        Dim lCount As Long
        Dim lindex As Long
        Dim pIZBaseApp As ICApiIronCAD.IZBaseApp = Nothing
        Dim pValues(4 - 1) As Double

        calcDistance = -1

        ' The part's own element is kept only so its Id can exclude hits on the part itself in the
        ' loop below.
        Dim pCurrentElement As ICApiIronCAD.IZElement = Utils.XformShapeToIZElement(objPart)

        ' The global position is both the ray origin and the start point of each hit direction
        ' tested against the normal.
        GetShapeGlobalPosition(objPart, px, py, pz)
        Dim rx As Double
        Dim ry As Double
        Dim rz As Double
        Dim r As Double

        GetShapeGlobalRotation(objPart, rx, ry, rz, r)

        ' The second property is tried only when reading the first one throws. If the first
        ' returns Nothing without throwing, the check below returns -1.
        Try

            pIZBaseApp = objPart.Page.Application.ZIronCADApp
        Catch ex As Exception

            If pIZBaseApp Is Nothing Then
                pIZBaseApp = objPart.Page.Application.ZInovateApp()
            End If

        End Try

        If pIZBaseApp Is Nothing Then Return -1

        ' The same application object is used through its math utility interface to create the ray
        ' point and vector, and its ActiveDoc runs the ray test.
        pIZMathUtility = pIZBaseApp

        pIZSceneDocUtility = pIZBaseApp.ActiveDoc


        pValues(0) = px
        pValues(1) = py
        pValues(2) = pz
        ' The array only seeds the point object; its fourth entry stays 0, and X, Y and Z are
        ' overwritten with converted values right after.
        pMathPoint = pIZMathUtility.CreateMathPoint(pValues)
        ' convert to system units (metres), those of the ray test
        pMathPoint.X = ConvertFromPageUnitToUnit(objPart.page, px, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter)
        pMathPoint.Y = ConvertFromPageUnitToUnit(objPart.page, py, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter)
        pMathPoint.Z = ConvertFromPageUnitToUnit(objPart.page, pz, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter)

        ' GetNormal fills dx, dy and dz by reference. That one direction is both the ray direction
        ' and the reference for the angle filter in the loop.
        objPart.GetNormal(dx, dy, dz)

        pValues(0) = dx
        pValues(1) = dy
        pValues(2) = dz
        pMathVector = pIZMathUtility.CreateMathVector(pValues)
        ' pNormal keeps the normal so each hit direction can be compared with it in the
        ' loop.
        pNormal.SetPosition(dx, dy, dz)
        pMathVector.X = pNormal.X
        pMathVector.Y = pNormal.Y
        pMathVector.Z = pNormal.Z

        ' Width and depth are read from the first entries of the part's sizebox component
        ' collections, which are indexed from 1.
        Dim sizeboxInstanceFromShape = objPart.components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeComponentSizebox).Item(1).Shapes.item(1)
        Dim sizebox = sizeboxInstanceFromShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
        Dim dWidth As Double = sizebox.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentVariableWidth).Value
        Dim dDepth As Double = sizebox.Variable(IronCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxComponentVariableDepth).Value

        Dim dRadius As Double
        ' The ray radius is half of the larger sizebox side, e.g. width 200 and depth 120 give
        ' 100 page units before the conversion to system units.
        If dWidth > dDepth Then
            dRadius = dWidth / 2
        Else
            dRadius = dDepth / 2
        End If

        ' At most 500 hits are returned; any beyond that cap are never filtered or measured.
        pRayTestContext.MaxHitNumber = 500

        pRayTestContext.RayDirection = pMathVector

        pRayTestContext.RayPoint = pMathPoint

        ' The radius goes through the same conversion as the ray point, so both are in the units
        ' the ray test works in.
        pRayTestContext.RayRadius = ConvertFromPageUnitToUnit(objPart.page, dRadius, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter)


        ' Hit point and hit normal data are requested; the loop reads HitPoint through
        ' getGlobalHitPoint and NormalDirection for the debug output.
        pRayTestContext.RayTestRequestTypes = ICApiIronCAD.eyeRayTestReqType.eyeRayTestRequestHitPointDataBool + ICApiIronCAD.eyeRayTestReqType.eyeRayTestRequestHitNormalDataBool

        pIZArray = pIZSceneDocUtility.RayTest(pRayTestContext)

        Dim pHitX As Double
        Dim pHitY As Double
        Dim pHitZ As Double
        ' Zero doubles as "no distance yet": the first positive distance replaces it, and later
        ' ones replace it only when smaller.
        Dim dFinalDistance As Double = 0

        If Not pIZArray Is Nothing Then

            ' Count fills lCount by reference. A count of 0 runs no iterations and leaves the
            ' result at 0.
            pIZArray.Count(lCount)

            For lindex = 0 To lCount - 1

                pIZArray.Get(lindex, pRayTestResult)
                If Not pRayTestResult Is Nothing Then

                    pRayTestEntityResult = pRayTestResult

                    Debug.Print(CStr(pRayTestResult.NormalDirection.X) & "  " & CStr(pRayTestResult.NormalDirection.Y) & "   " & CStr(pRayTestResult.NormalDirection.Z))
                    Debug.Print(pRayTestResult.HitElement.Name)

                    If pCurrentElement.Id <> pRayTestResult.HitElement.Id Then

                        ' When the hit element has no matching tree shape, the outputs are NaN.
                        ' The distance is then NaN, Math.Round(NaN) > 0 is false, and the hit is
                        ' dropped.
                        getGlobalHitPoint(objPart.application.activePage, pRayTestResult, pHitX, pHitY, pHitZ)

                        Dim pSS As New ICAOCommon.ICVector4d

                        ' The vector is built from the part position and the hit point and then
                        ' normalized, so only its direction is compared with the normal.
                        pSS.SetPositionFromPoints(px, pHitX, py, pHitY, pz, pHitZ)

                        pSS.Normalize()

                        ' Only the zero vector, when the hit coincides with the part position,
                        ' is skipped.
                        If Not (pSS.X = 0 And pSS.Y = 0 And pSS.Z = 0) Then
                            Dim dAngle As Double = pSS.AngleBetween(pNormal)
                            Debug.Print("Angle  " & dAngle)

                            ' Both tests must pass: the angle bound keeps hits roughly ahead of
                            ' the normal, and the colinear status rejects the exactly antiparallel
                            ' case.
                            If (dAngle < 45.0) And (pSS.GetColinearStatus(pNormal) <> ICAOCommon.ICVector4d.ICColinearStatus.COLINEAR_ANTIPARALLEL) Then

                                Dim pUnitutils As New ICAOCommon.UnitUtils
                                ' The ray point was set in system units for the ray test, so it
                                ' is converted back to page units to match the hit point from
                                ' getGlobalHitPoint before the distances are compared.
                                Dim dGxmm = pUnitutils.ConvertUnits(objPart.application.activePage, pMathPoint.X, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter, ICAOCommon.UnitUtils.ICUnit.eyeInch)

                                Dim dGymm = pUnitutils.ConvertUnits(objPart.application.activePage, pMathPoint.Y, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter, ICAOCommon.UnitUtils.ICUnit.eyeInch)
                                Dim dGzmm = pUnitutils.ConvertUnits(objPart.application.activePage, pMathPoint.Z, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter, ICAOCommon.UnitUtils.ICUnit.eyeInch)

                                Dim dDistanceSection As Double = Math.Sqrt((dGxmm - pHitX) ^ 2 + (dGymm - pHitY) ^ 2 + (dGzmm - pHitZ) ^ 2)

                                ' Hits closer than 0.0005 round to 0.000 and are ignored. For
                                ' example, distances 12.5, 8.0 and 0.0004 give 8.0.
                                If Math.Round(dDistanceSection, 3) > 0 Then
                                    If dFinalDistance = 0 Then
                                        dFinalDistance = dDistanceSection
                                    Else
                                        If dDistanceSection < dFinalDistance Then
                                            dFinalDistance = dDistanceSection
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If

            Next

            ' The result is set only when RayTest returned an array; otherwise the -1 from above
            ' is returned.
            calcDistance = dFinalDistance

        End If

    End Function

    ''' <summary>
    ''' Returns -1 when no application object is found or RayTest gives no array, and 0 when no hit
    ''' qualifies. Otherwise it returns the largest distance between cPosition and a hit on element
    ''' iIDPart whose reported hit normal is parallel to cLocalDir. cDirection sets the ray
    ''' direction, and iIDPart is compared with the hit element's Id.
    ''' </summary>
    Public Function calcPointDistance(ByVal objPage As Object, iIDPart As Integer, cLocalDir As ICAOCommon.ICVector4d, cDirection As ICAOCommon.ICVector4d, cPosition As ICAOCommon.ICVector4d) As Double

        ' fin a point that is then center of sizebox
        Dim pMathPoint As ICApiIronCAD.ZMathPoint
        Dim pMathVector As ICApiIronCAD.ZMathVector
        Dim pRayTestContext = New ICApiIronCAD.ZRayTestContext()
        Dim pRayTestResult As ICApiIronCAD.IZRayTestResult = Nothing
        Dim pRayTestEntityResult As ICApiIronCAD.IZRayTestEntityResult ' to remove at end only for debug
        Dim pIZSceneDocUtility As ICApiIronCAD.IZSceneDocUtility
        Dim pIZArray As ICApiIronCAD.IZArray
        Dim pIZMathUtility As ICApiIronCAD.IZMathUtility = Nothing
        Dim pPosition As New ICAOCommon.ICVector4d
        Dim lCount As Long
        Dim lindex As Long
        Dim pIZBaseApp As ICApiIronCAD.IZBaseApp = Nothing
        Dim pValues(4 - 1) As Double


        calcPointDistance = -1

        Try

            pIZBaseApp = objPage.Application.ZIronCADApp
        Catch ex As Exception

            If pIZBaseApp Is Nothing Then
                pIZBaseApp = objPage.Application.ZInovateApp()
            End If

        End Try

        If pIZBaseApp Is Nothing Then Return -1

        pIZMathUtility = pIZBaseApp

        pIZSceneDocUtility = pIZBaseApp.ActiveDoc


        pValues(0) = cPosition.X
        pValues(1) = cPosition.Y
        pValues(2) = cPosition.Z
        ' As in calcDistance, the array only seeds the point, whose coordinates are replaced by
        ' the converted values of cPosition.
        pMathPoint = pIZMathUtility.CreateMathPoint(pValues)
        ' convert to system units
        pMathPoint.X = ConvertFromPageUnitToUnit(objPage, cPosition.X, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter)
        pMathPoint.Y = ConvertFromPageUnitToUnit(objPage, cPosition.Y, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter)
        pMathPoint.Z = ConvertFromPageUnitToUnit(objPage, cPosition.Z, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter)

        pValues(0) = cDirection.X
        pValues(1) = cDirection.Y
        pValues(2) = cDirection.Z
        pMathVector = pIZMathUtility.CreateMathVector(pValues)


        ' At most 100 hits are returned.
        pRayTestContext.MaxHitNumber = 100

        pRayTestContext.RayDirection = pMathVector

        pRayTestContext.RayPoint = pMathPoint

        ' The tiny radius makes the test behave as a thin line from cPosition along cDirection,
        ' unlike the sizebox-wide ray in calcDistance.
        pRayTestContext.RayRadius = 0.0000001

        pRayTestContext.RayTestRequestTypes = ICApiIronCAD.eyeRayTestReqType.eyeRayTestRequestHitPointDataBool + ICApiIronCAD.eyeRayTestReqType.eyeRayTestRequestHitNormalDataBool

        pIZArray = pIZSceneDocUtility.RayTest(pRayTestContext)

        Dim pX As Double
        Dim PY As Double
        Dim pZ As Double
        Dim dDistanceSection As Double
        Dim dFinalDistance As Double = 0

        If Not pIZArray Is Nothing Then

            pIZArray.Count(lCount)

            For lindex = 0 To lCount - 1

                pIZArray.Get(lindex, pRayTestResult)
                If Not pRayTestResult Is Nothing Then

                    pRayTestEntityResult = pRayTestResult

                    Dim pSS As New ICAOCommon.ICVector4d

                    ' Here the surface normal reported at the hit is compared, not the direction
                    ' from the start point to the hit as in calcDistance.
                    pSS.SetPosition(pRayTestResult.NormalDirection.X, pRayTestResult.NormalDirection.Y, pRayTestResult.NormalDirection.Z)

                    Debug.Print(CStr(pRayTestResult.NormalDirection.X) & "  " & CStr(pRayTestResult.NormalDirection.Y) & "   " & CStr(pRayTestResult.NormalDirection.Z))

                    If pRayTestResult.HitElement.Id = iIDPart Then
                        ' Only exactly parallel normals pass; antiparallel or other directions are
                        ' skipped.
                        If pSS.GetColinearStatus(cLocalDir) = ICAOCommon.ICVector4d.ICColinearStatus.COLINEAR_PARALLEL Then
                            getGlobalHitPoint(objPage.application.activepage, pRayTestResult, pX, PY, pZ)


                            Dim pUnitutils As New ICAOCommon.UnitUtils
                            ' The start point gets the same unit pair as the hit point from
                            ' getGlobalHitPoint so the subtraction below compares like values.
                            Dim dGxmm = pUnitutils.ConvertUnits(objPage, pMathPoint.X, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter, ICAOCommon.UnitUtils.ICUnit.eyeInch)
                            Dim dGymm = pUnitutils.ConvertUnits(objPage, pMathPoint.Y, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter, ICAOCommon.UnitUtils.ICUnit.eyeInch)
                            Dim dGzmm = pUnitutils.ConvertUnits(objPage, pMathPoint.Z, ICAOCommon.UnitUtils.ICUnit.eyeMillimeter, ICAOCommon.UnitUtils.ICUnit.eyeInch)
                            dDistanceSection = Math.Sqrt((dGxmm - pX) ^ 2 + (dGymm - PY) ^ 2 + (dGzmm - pZ) ^ 2)

                            ' Unlike calcDistance, this keeps the larger value. For example,
                            ' qualifying distances 3.2 and 7.9 give 7.9, and any distance that
                            ' rounds to 0.000 is ignored.
                            If Math.Round(dDistanceSection, 3) > 0 Then
                                If dFinalDistance = 0 Then
                                    dFinalDistance = dDistanceSection
                                Else
                                    If dDistanceSection > dFinalDistance Then
                                        dFinalDistance = dDistanceSection
                                    End If
                                End If
                            End If
                        End If

                    End If
                End If

            Next

            calcPointDistance = dFinalDistance

        End If

    End Function

    ''' <summary>
    ''' Starts from the shape's PositionTransform and multiplies in SizeboxToParentTransform while
    ''' walking up the tree, then returns the translation part. If the shape's own SystemID is
    ''' non-zero, the walk moves to the parent before the first multiply. The loop ends after the
    ''' pass on a shape whose SystemID is 0, and that shape's transform is included.
    ''' </summary>
    Public Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)

        Dim pICShape As New ICAOCommon.ICShape
        Dim pSceneUtils As New ICAOCommon.SceneUtils
        pICShape.Shape = shape
        Dim pPart = pICShape.PositionTransform
        Dim pBaseMatrix As ICAOCommon.ICMatrix4d

        Dim currentShape As Object = shape
        Do
            If currentShape.SystemID <> 0 Then
                ' Get parent shape
                currentShape = pSceneUtils.GetShapeParent(currentShape)
                pICShape.Shape = currentShape
            End If

            pBaseMatrix = pICShape.SizeboxToParentTransform
            pPart.MultiplySelfByMatrix(pBaseMatrix)

        Loop While currentShape.SystemID <> 0
        ' The outputs are written by reference only here, after the whole chain has been composed.
        pPart.GetTranslation(dx, dy, dz)


    End Sub

    ''' <summary>
    ''' Uses the same upward walk as GetShapeGlobalPosition but starts from AnchorTransform and
    ''' returns the composed rotation as an axis and an angle.
    ''' </summary>
    Private Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef dRangle As Double)
        Dim pICShape As New ICAOCommon.ICShape
        Dim pSceneUtils As New ICAOCommon.SceneUtils
        pICShape.Shape = shape
        Dim pPart = pICShape.AnchorTransform
        Dim pBaseMatrix As ICAOCommon.ICMatrix4d

        Dim currentShape As Object = shape
        Do
            If currentShape.SystemID <> 0 Then
                ' Get parent shape
                currentShape = pSceneUtils.GetShapeParent(currentShape)
                pICShape.Shape = currentShape
            End If

            pBaseMatrix = pICShape.SizeboxToParentTransform
            pPart.MultiplySelfByMatrix(pBaseMatrix)

        Loop While currentShape.SystemID <> 0
        pPart.GetAxisAndAngle(drx, dry, drz, dRangle)
        pICShape = Nothing
        pSceneUtils = Nothing

    End Sub

    ''' <summary>
    ''' Returns NaN in all three outputs when the hit element cannot be found in the page's shape
    ''' tree. Otherwise it converts the hit point's units and builds a matrix holding the hit
    ''' shape's rotation with the hit point as translation. It then composes that matrix up through
    ''' the shape's ancestors and returns the resulting translation.
    ''' </summary>
    Private Sub getGlobalHitPoint(ByVal objPage As Object, ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByRef dGx As Double, ByRef dGy As Double, ByRef dGz As Double)

        Dim pShape As Object = XformIZElementToTShape(objPage, cZrayResult.HitElement)

        If pShape Is Nothing Then
            dGx = Double.NaN
            dGy = Double.NaN
            dGz = Double.NaN
            Exit Sub
        End If

        ' The transforms below come from the tree shape's instance shape, not from the tree shape
        ' itself.
        Dim pICShape As Object = pShape.instanceshape

        Dim pUnitUtils As New ICAOCommon.UnitUtils



        ' Hit points come back in system units and are converted to page units, those of the
        ' shapes' transforms below, so the returned global point is in page units.
        Dim x = pUnitUtils.ConvertUnits(objPage, cZrayResult.HitPoint.X,
                                        ICAOCommon.UnitUtils.ICUnit.eyeMillimeter,
                                        ICAOCommon.UnitUtils.ICUnit.eyeInch)

        Dim y = pUnitUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Y,
                                        ICAOCommon.UnitUtils.ICUnit.eyeMillimeter,
                                        ICAOCommon.UnitUtils.ICUnit.eyeInch)


        Dim z = pUnitUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Z,
                                        ICAOCommon.UnitUtils.ICUnit.eyeMillimeter,
                                        ICAOCommon.UnitUtils.ICUnit.eyeInch)

        Dim cTransform = New ICAOCommon.ICTransform
        cTransform.SetPosition(x, y, z)

        Dim pBaseMatrix As ICAOCommon.ICMatrix4d

        Dim pShapeb As New ICAOCommon.ICShape
        pShapeb.Shape = pICShape
        pBaseMatrix = pShapeb.SizeboxToParentTransform

        Dim pPart As New ICAOCommon.ICMatrix4d

        ' A fresh matrix times the hit shape's SizeboxToParentTransform yields the rotation whose
        ' axis and angle are rebuilt into pmatorg below.
        pPart.MultiplySelfByMatrix(pBaseMatrix)

        Dim rx As Double
        Dim ry As Double
        Dim rz As Double
        Dim r As Double

        pPart.GetAxisAndAngle(rx, ry, rz, r)
        Dim pSceneUtils As New ICAOCommon.SceneUtils

        Dim pvect As New ICAOCommon.ICVector4d
        Dim pmatorg As New ICAOCommon.ICMatrix4d
        pvect.X = rx
        pvect.Y = ry
        pvect.Z = rz
        ' The rebuilt rotation gets the hit point as its translation, and the shape's
        ' SizeboxToParentTransform is then multiplied onto it before the ancestor walk.
        pmatorg.SetRotationAboutArbitraryAxis(pvect, r)
        pmatorg.SetTranslation(x, y, z)
        Dim pShapec As New ICAOCommon.ICShape
        pShapec.Shape = pICShape
        pBaseMatrix = pShapec.SizeboxToParentTransform
        pmatorg.MultiplySelfByMatrix(pBaseMatrix)


        Dim currentShape As Object
        currentShape = pICShape
        ' If the hit shape's SystemID is 0, the loop runs once and multiplies that same transform
        ' again. Otherwise each ancestor's transform is applied in turn, ending with the first one
        ' whose SystemID is 0.
        Do
            If currentShape.SystemID <> 0 Then
                ' Get parent shape
                currentShape = pSceneUtils.GetShapeParent(currentShape)
                pShapec.Shape = currentShape
            End If
            pBaseMatrix = pShapec.SizeboxToParentTransform
            pmatorg.MultiplySelfByMatrix(pBaseMatrix)
        Loop While currentShape.SystemID <> 0


        pmatorg.GetTranslation(dGx, dGy, dGz)

    End Sub


    ''' <summary>
    ''' Matches the element's id against TSID across the page's top-level child shapes and nested
    ''' chains. It returns the first match, or Nothing when none is found, since the function result
    ''' is left unset.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As ICApiIronCAD.IZElement) As Object

        Dim lId As Long = cIZElem.id

        Dim pChildShapes As Object

        Dim tmp As Object = Nothing

        pChildShapes = objPage.shape.ChildShapes

        tmp = findTShapeInScene(pChildShapes, lId)

        If Not tmp Is Nothing Then
            XformIZElementToTShape = tmp
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Same search as XformIZElementToTShape but takes the id directly instead of reading it from
    ''' an element.
    ''' </summary>
    Private Function GetTreeShapeUsingID(ByVal objPage As Object, ByVal lId As Long) As Object

        Dim pChildShapes As Object


        pChildShapes = objPage.shape.ChildShapes

        GetTreeShapeUsingID = findTShapeInScene(pChildShapes, lId)

    End Function

    ''' <summary>
    ''' Depth-first search over a 1-based shape collection that returns the first shape whose TSID
    ''' equals lId. It descends only into children whose instance shape type is eyeChain. A Nothing
    ''' collection or no match returns Nothing.
    ''' </summary>
    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lId As Long) As Object

        findTShapeInScene = Nothing

        If pChildShapes Is Nothing Then Exit Function

        Dim j As Long


        For j = 1 To pChildShapes.Count

            If pChildShapes.Item(j).TSID = lId Then

                findTShapeInScene = pChildShapes.Item(j)

                Exit For

            Else
                ' The function name doubles as the result variable, so this check stops the loop
                ' once a match has been stored.
                If Not findTShapeInScene Is Nothing Then Exit For

                If pChildShapes.Item(j).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.eyeChain Then

                    ' The recursive result is stored in the function name, and the check after it
                    ' ends the scan as soon as a nested chain holds the match.
                    findTShapeInScene = findTShapeInScene(pChildShapes.Item(j).ChildShapes, lId)

                End If

                If Not findTShapeInScene Is Nothing Then Exit For
            End If

        Next

    End Function

End Module
