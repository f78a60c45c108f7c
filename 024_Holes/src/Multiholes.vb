' Cuts matching holes into every part that a hole tool's axis passes through in the active scene.
' generateMultiHoles finds the tool's position and axis in the parent frame and shoots a ray along
' the reversed axis through the scene document. It regroups the hits by part into entry and exit
' pairs and, for each part, calls addThroughHoleToPart or addBlindHoleToPart with the hit point
' and the surface normal there. Both adders build a HoleSimple, orient it with getHoleRotation and
' finish with SetHoleMoveBehavior. For blind holes, getGlobalHitPoint walks the scene tree upward
' so that GetPointDistance can compare each hit with the tool origin and the requested depth, and
' findTShapeInScene maps a hit's element ID back to its tree shape.
Imports System.Math
Imports IronCADCOMInterop

Module MultiHoles


    ''' <summary>
    ''' Returns False when the tool is not in the page tree, when neither ZIronCADApp nor
    ''' ZInovateApp is available, or when the ray test returns no array; otherwise it returns True
    ''' once all hits are processed. iNumOfPart limits the ray to two hits per part, and bIsThroug
    ''' chooses between through holes in each pierced part and blind holes that stop dDepth from the
    ''' tool origin.
    ''' </summary>
    Public Function generateMultiHoles(ByVal cParentMatrix As ICAOCommon.ICMatrix4d, ByVal objHole As Object,  _
                                        ByVal iNumOfPart As Integer, ByVal dDiam As Double, ByVal dDepth As Double, ByVal bIsThroug As Boolean, _
                                        ByVal strGas As String, ByVal bIsThread As Boolean, ByVal dPitchToll As Double, ByVal iTollID As Integer, _
                                         ByVal iAngleBottom As Integer, ByVal strCallout As String, ByVal iUOM As Integer, ByVal iThreadPerInch As Integer, _
                                         ByVal bApplyColor As Boolean, ByVal strColorInfo As String) As Boolean


        ' cZrayTest collects the ray start, direction, radius, hit types and hit limit before
        ' RayTest runs.
        Dim cZrayTest As New interop.ICApiIronCAD.ZRayTestContext
        Dim bRes As Boolean

        Dim cZrayResult As interop.ICApiIronCAD.IZRayTestResult = Nothing
        Dim cZdoc As interop.ICApiIronCAD.IZSceneDoc
        Dim cZRayUtils As interop.ICApiIronCAD.IZSceneDocUtility
        Dim cZRayResultArray As interop.ICApiIronCAD.IZArray
        Dim cIZMath As interop.ICApiIronCAD.IZMathUtility
        Dim cPoint As interop.ICApiIronCAD.ZMathPoint
        Dim cVector As interop.ICApiIronCAD.ZMathVector
        Dim cDirVector As New ICAOCommon.ICVector4d
        Dim cUndoVector As New ICAOCommon.ICVector4d
        Dim lCount As Long
        Dim i As Long
        Dim j As Long
        Dim objApp As Object
        Dim zApp As interop.ICApiIronCAD.IZBaseApp
        Dim dpos(3) As Double
        Dim dRx As Double
        Dim dRy As Double
        Dim dRz As Double
        Dim dRAng As Double

        Dim dPx As Double
        Dim dPy As Double
        Dim dPz As Double

        Dim hit As Object
        Dim tmpShape As Object
        Dim instanceShape As Object

        ' Despite its name, objApp holds the active page, and it is the page passed to the tree
        ' lookups and unit conversions below.
        objApp = objHole.application.activepage
        ' The tool's tree shape is needed to reach its parent instance, so without it nothing can
        ' be cut and the method returns False.
        instanceShape = Utils.XFormShapeToTreeShape(objHole.application.activePage.shape.ChildShapes, objHole)
        If instanceShape Is Nothing Then
            Return False
        End If
        ' tmpShape is the instance that owns the tool, and its element ID is used later to skip
        ' hits on the tool's own part.
        tmpShape = instanceShape.parent.instanceshape

        'return correct position
        'At this point what I want is to see the rotation and the position of the tool if it was in the 
        'parent local coordinates system.
        cParentMatrix.GetAxisAndAngle(dRx, dRy, dRz, dRAng)

        Dim cMatrix As ICAOCommon.ICMatrix4d

        ' The tool's own position transform is carried into the parent frame by cParentMatrix; the
        ' resulting translation is the ray start in page units and is also kept as cNewPoint for
        ' depth measurements.
        cMatrix = GetPositionMtrx(objHole)
        cMatrix.MultiplySelfByMatrix(cParentMatrix)
        cMatrix.GetTranslation(dPx, dPy, dPz)


        ' Reading either application property can raise an error under late binding; here such an
        ' error leaves cIZMath as Nothing, and Exit Function then returns the default False.
        On Error Resume Next
        cIZMath = objHole.application.ZIronCADApp
        If cIZMath Is Nothing Then
            cIZMath = objHole.application.ZInovateApp
        End If
        If cIZMath Is Nothing Then
            Exit Function
        End If

        On Error GoTo 0


        dpos(0) = dPx
        dpos(1) = dPy
        dpos(2) = dPz
        ' The point is first built from page-unit values and then overwritten with metres, the
        ' unit the ray test works in; the Debug.Print calls below multiply hit coordinates by 1000
        ' to show millimetres.
        cPoint = cIZMath.CreateMathPoint(dpos)
        cPoint.X = Utils.ConvertFromPageUnitToUnit(objHole.page, dPx, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M)
        cPoint.Y = Utils.ConvertFromPageUnitToUnit(objHole.page, dPy, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M)
        cPoint.Z = Utils.ConvertFromPageUnitToUnit(objHole.page, dPz, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M)

        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double

        ' GetNormal gives the tool's axis in its own frame, before any parent rotation.
        objHole.GetNormal(dX, dY, dZ)

        dpos(0) = dX
        dpos(1) = dY
        dpos(2) = dZ


        cVector = cIZMath.CreateMathVector(dpos)

        cDirVector.SetPosition(dX, dY, dZ)
        cUndoVector.SetPosition(dRx, dRy, dRz)


        ' Rotating the normal by the parent's axis and angle, read from cParentMatrix above, puts
        ' it in the same frame as the ray start. Negating it then sends the ray from the tool
        ' origin against the normal; for example, a normal of (0,0,1) with no parent rotation
        ' gives a ray direction of (0,0,-1).
        cDirVector.RotateAboutArbitraryAxis(cUndoVector, dRAng)
        cVector.X = (cDirVector.X * (-1))
        cVector.Y = (cDirVector.Y * (-1))
        cVector.Z = (cDirVector.Z * (-1))

        ' Same fallback as for the math utility: ZIronCADApp is tried first, then ZInovateApp, and
        ' if both are missing the method ends with False.
        On Error Resume Next

        zApp = objHole.application.ZIronCADApp
        If zApp Is Nothing Then
            zApp = objHole.application.ZInovateApp
        End If
        If zApp Is Nothing Then
            Exit Function
        End If

        On Error GoTo 0

        cZdoc = zApp.ActiveDoc
        ' The scene document is cast to its utility interface, which provides RayTest.
        cZRayUtils = CType(cZdoc, interop.ICApiIronCAD.IZSceneDocUtility)

        cZrayTest.RayDirection = cVector
        cZrayTest.RayPoint = cPoint
        cZrayTest.RayRadius = 0.001
        cZrayTest.RayTestRequestTypes = 22

        ' Two hits are expected for each part, one on entry and one on exit, so three parts allow
        ' up to six hits; hits beyond that limit are not reported.
        cZrayTest.MaxHitNumber = iNumOfPart * 2
        cZRayResultArray = cZRayUtils.RayTest(cZrayTest)
        ' When RayTest returns Nothing the whole block is skipped and the function ends with the
        ' default False.
        If Not (cZRayResultArray Is Nothing) Then
            'Set up the test and get the results

            'check if the part is hitted more time   
            cZRayResultArray.Count(lCount)


            Dim cNewPoint As New ICAOCommon.ICVector4d
            Dim cTestPoint As New ICAOCommon.ICVector4d
            Dim cZExitRayResult As interop.ICApiIronCAD.IZRayTestResult = Nothing
            Dim bAlreadyFound As Boolean
            Dim lElementId As Long
            ' VB gives this array lCount + 1 zero-filled slots; it is indexed by the 1-based
            ' position j in hitCollection, which never exceeds lCount, and records the parts that
            ' already received a through hole.
            Dim pdParentPartDone(CInt(lCount)) As Long
            Dim dEntryDistance As Double
            Dim dExitDistance As Double

            Dim shapeTS As Object
            Dim partShape As Object
            Dim dGhitPointX As Double
            Dim dGhitPointY As Double
            Dim dGhitPointZ As Double

            Dim partShapeId As Long
            Dim AxisPointID As Long
            Dim dAxisVectorW As Double
            Dim dAxisVectorX As Double
            Dim dAxisVectorY As Double
            Dim dAxisVectorZ As Double

            'element ID of the part that holds the hole tool
            AxisPointID = Utils.XformShapeToIZElement(tmpShape).Id

            'take the system ID of the point of connection
            cNewPoint.X = dPx
            cNewPoint.Y = dPy
            cNewPoint.Z = dPz

            ' hitCollection will hold the hits regrouped by part: each part's hits stay together
            ' in ray order, and the parts follow the order of their first hit. For example, A1 B1
            ' A2 B2 becomes A1 A2 B1 B2.
            Dim hitCollection As New Collection

            ' Diagnostic pass only: prints each hit in millimetres with its element name.
            For i = 0 To (lCount - 1)
                cZRayResultArray.Get(i, cZrayResult)
                If cZrayResult IsNot Nothing Then
                    Debug.Print("X :" + CStr((cZrayResult.HitPoint.X) * 1000) + "   Y:" + CStr((cZrayResult.HitPoint.Y) * 1000) + "   Z:" + CStr((cZrayResult.HitPoint.Z) * 1000) + "    " + cZrayResult.HitElement.Name)
                End If
            Next

            For i = 0 To (lCount - 1)
                cZRayResultArray.Get(i, cZrayResult)
                partShapeId = cZrayResult.HitElement.Id
                bAlreadyFound = False
                ' A part already in the collection had all of its hits gathered when its first hit
                ' was seen, so its later hits are skipped here.
                For j = 1 To hitCollection.Count
                    hit = CType(hitCollection.Item(CInt(j)), interop.ICApiIronCAD.IZRayTestResult)
                    If hit.HitElement.Id = partShapeId Then
                        bAlreadyFound = True
                        Exit For
                    End If
                Next

                If Not bAlreadyFound Then

                    Debug.Print(cZrayResult.HitElement.Name + vbTab + CStr((cZrayResult.HitPoint.X) * 1000) + vbTab + CStr((cZrayResult.HitPoint.Y) * 1000) + vbTab + CStr((cZrayResult.HitPoint.Z) * 1000) + vbTab + vbTab + CStr((cZrayResult.NormalDirection.X)) + vbTab + CStr((cZrayResult.NormalDirection.Y)) + vbTab + CStr((cZrayResult.NormalDirection.Z)))

                    hitCollection.Add(cZrayResult)
                    ' Pulls in every later hit on the same part right after its first one, which
                    ' keeps each part's entry and exit next to each other.
                    For j = (i + 1) To (lCount - 1)
                        cZRayResultArray.Get(j, cZrayResult)
                        If cZrayResult.HitElement.Id = partShapeId Then
                            Debug.Print(cZrayResult.HitElement.Name + vbTab + CStr((cZrayResult.HitPoint.X) * 1000) + vbTab + CStr((cZrayResult.HitPoint.Y) * 1000) + vbTab + CStr((cZrayResult.HitPoint.Z) * 1000) + vbTab + vbTab + CStr((cZrayResult.NormalDirection.X)) + vbTab + CStr((cZrayResult.NormalDirection.Y)) + vbTab + CStr((cZrayResult.NormalDirection.Z)))
                            hitCollection.Add(cZrayResult)
                        End If
                    Next
                End If

            Next

            ' Step 2 treats positions 1, 3, 5 and so on as entries and the position that follows
            ' each as the exit. This pairing holds while each part contributes an even number of
            ' hits in ray order.
            For j = 1 To hitCollection.Count Step 2
                cZrayResult = CType(hitCollection.Item(j), interop.ICApiIronCAD.IZRayTestResult)
                If cZrayResult IsNot Nothing Then

                    ' Hits on the part that holds the tool are skipped, so that part gets no extra
                    ' hole.
                    If cZrayResult.HitElement.Id = AxisPointID Then
                        Continue For

                    End If

                    bAlreadyFound = False
                    ' A part that already received a through hole is not cut again; for example, a
                    ' part whose hits fill positions 1 to 4 because the ray crosses it twice is
                    ' skipped at its second pair.
                    For i = 0 To (pdParentPartDone.Length - 1)
                        If cZrayResult.HitElement.Id = pdParentPartDone(i) Then
                            bAlreadyFound = True
                            Exit For
                        End If
                    Next
                    If bAlreadyFound = False Then
                        'take the instance shape of part and add holes to corresponding partshape
                        If bAlreadyFound = False Then
                            ' The hit's element ID is matched against tree shape IDs to find the
                            ' part, and the hole goes into that part's instance shape.
                            shapeTS = GetTreeShapeUsingID(objApp, cZrayResult.HitElement.Id)
                            partShape = shapeTS.InstanceShape
                            If bIsThroug = True Then
                                ' The hole is placed at the entry point and oriented along the
                                ' surface normal there, and addThroughHoleToPart takes its depth
                                ' from the part's size.
                                addThroughHoleToPart(partShape, objHole, cZrayResult.HitPoint, cZrayResult.NormalDirection, _
                                                                                                dDiam, strGas, bIsThread, _
                                                                                                dPitchToll, iTollID, iAngleBottom, _
                                                                                                strCallout, iUOM, iThreadPerInch, _
                                                                                                bApplyColor, strColorInfo)
                             

                                ' Only the through-hole branch records the part as done.
                                pdParentPartDone(j) = cZrayResult.HitElement.Id
                            Else
                                


                                ' Both distances are measured in page units from the tool origin
                                ' cNewPoint to the hit point carried through the part's parents.
                                getGlobalHitPoint(objApp, cZrayResult, dGhitPointX, dGhitPointY, dGhitPointZ)
                                cTestPoint.X = dGhitPointX
                                cTestPoint.Y = dGhitPointY
                                cTestPoint.Z = dGhitPointZ

                                dEntryDistance = GetPointDistance(cNewPoint, cTestPoint)


                                ' Parts entered at or beyond dDepth get no hole, while a part
                                ' entered before that depth needs its exit hit to decide how far
                                ' the hole goes.
                                If dEntryDistance < dDepth Then

                                    ' Without a following exit hit in the collection, this entry
                                    ' gets no hole.
                                    If j < hitCollection.Count Then

                                        cZExitRayResult = CType(hitCollection.Item(j + 1), interop.ICApiIronCAD.IZRayTestResult)
                                        getGlobalHitPoint(objApp, cZExitRayResult, dGhitPointX, dGhitPointY, dGhitPointZ)

                                        cTestPoint.X = dGhitPointX
                                        cTestPoint.Y = dGhitPointY
                                        cTestPoint.Z = dGhitPointZ

                                        dExitDistance = GetPointDistance(cNewPoint, cTestPoint)

                                        ' With dDepth 30, a part entered at 10 and left at 25 gets
                                        ' a hole 15 deep with a flat bottom. A next part entered
                                        ' at 25 and left at 40 gets a hole 5 deep with the
                                        ' requested bottom angle, and Exit For stops there because
                                        ' the depth is used up.
                                        If dExitDistance > dDepth Then
                                            addBlindHoleToPart(partShape, objHole, cZrayResult.HitPoint, cZrayResult.NormalDirection, _
                                                                     dDiam, dDepth - dEntryDistance, strGas, bIsThread, _
                                                                     dPitchToll, iTollID, iAngleBottom, _
                                                                     strCallout, iUOM, iThreadPerInch, _
                                                                     bApplyColor, strColorInfo)

                                            Exit For
                                        Else
                                            ' The hole spans the whole thickness of this part, so
                                            ' the bottom angle is passed as 0 and the cut
                                            ' continues into the next part.
                                            addBlindHoleToPart(partShape, objHole, cZrayResult.HitPoint, cZrayResult.NormalDirection, _
                                                                   dDiam, dExitDistance - dEntryDistance, strGas, bIsThread, _
                                                                   dPitchToll, iTollID, 0, _
                                                                   strCallout, iUOM, iThreadPerInch, _
                                                                   bApplyColor, strColorInfo)

                                        End If

                                    End If


                                End If

                            End If
                        End If
                    End If
                End If
            Next
            ' Clearing drops the collection's references to the ray results before returning.
            hitCollection.Clear()

            Return True
        End If

    End Function
    '*****************************************
    '*Method: addBlindHoleToPart
    '*Purpose: calculate the rotation of the and generate the holes 
    '*on Part
    '*******************************************/
    Private Sub addBlindHoleToPart(ByVal objPart As Object, ByVal objHole As Object, _
                            ByVal cIZPoint As interop.ICApiIronCAD.ZMathPoint, ByVal cIZDir As interop.ICApiIronCAD.ZMathVector, _
                            ByVal dDiam As Double, ByVal dlen As Double, ByVal strGas As String, _
                            ByVal bIsThread As Boolean, ByVal dPitchToll As Double, ByVal iTollID As Integer, _
                            ByVal iAngleBottom As Integer, ByVal strCallout As String, ByVal iUOM As Integer, ByVal iThreadPerInch As Integer, _
                            ByVal bApplyColor As Boolean, ByVal strColorInfo As String)
        'delta value is to recalculate position because
        'ray starts from origin of hole, so vector start before the part
        Dim setth As New HoleSimple
        Dim objHole1 As Object
        ' A GAS value replaces the numeric code. Otherwise the diameter becomes the code with a
        ' dot as decimal separator, whatever the current culture, so 6,5 becomes 6.5.
        If strGas <> "" Then
            setth.isTypeGAS = True
            setth.GASValue = strGas
            setth.Code = strGas
        Else
            setth.Code = dDiam.ToString.Replace(",", ".").Trim
        End If
        ' Only 0 selects metric; any other iUOM value selects imperial.
        If iUOM = 0 Then
            setth.IsImperial = False
        Else
            setth.IsImperial = True
        End If
        setth.ThreadPerInch = iThreadPerInch
        setth.isThrough = False
        setth.Depth = dlen
        ' Depth and thread depth are both dlen, so a threaded blind hole is threaded over its full
        ' length.
        setth.ThreadDepth = dlen
        setth.BottomAngle = iAngleBottom
        ' dPitchToll means the thread pitch when bIsThread is set and the tolerance otherwise;
        ' tolerance ID and colour are applied only to unthreaded holes.
        If bIsThread = True Then
            setth.isThread = True
            setth.ThreadPitch = dPitchToll
            If strCallout <> "" Then
                setth.isCallout = True
                setth.Callout = strCallout
            Else
                setth.Callout = ""
            End If
        Else
            setth.HToll = dPitchToll
            setth.TollID = iTollID
            setth.ApplyHoleColor = bApplyColor
            setth.HoleColor = strColorInfo
        End If
        setth.Diameter = dDiam

        ' The hole is created inside the part first and then positioned and rotated.
        objHole1 = setth.CreateInPart(objPart)

        Dim dRx As Double
        Dim dRy As Double
        Dim dRz As Double
        Dim dRAng As Double
        Dim cPoint As New ICAOCommon.UnitUtils
        Dim dPx As Double
        Dim dPy As Double
        Dim dPz As Double

        ' The ray hit point is in metres and is converted back into the page's units with the
        ' part's page before it is used as a position.
        dPx = cPoint.ConvertUnits(objPart.Page, cIZPoint.X, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dPy = cPoint.ConvertUnits(objPart.Page, cIZPoint.Y, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dPz = cPoint.ConvertUnits(objPart.Page, cIZPoint.Z, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)

        Utils.SetShapePosition(objHole1, dPx, dPy, dPz)

        ' Only the rotation from getHoleRotation is applied, which turns the hole's Z axis onto
        ' the surface normal at the hit.
        getHoleRotation(objPart.page, cIZPoint, cIZDir, dRx, dRy, dRz, dRAng)
        Utils.SetShapeRotation(objHole1, dRx, dRy, dRz, dRAng)

        SetHoleMoveBehavior(objHole1)


    End Sub

    '*****************************************
    '*Method: addThroughHoleToPart
    '*Purpose: calculate the rotation of the and generate the holes 
    '*on Part
    '*******************************************/
    Private Sub addThroughHoleToPart(ByVal objPart As Object, ByVal objHole As Object, _
                            ByVal cIZPoint As interop.ICApiIronCAD.ZMathPoint, ByVal cIZDir As interop.ICApiIronCAD.ZMathVector, _
                            ByVal dDiam As Double, ByVal strGas As String, _
                            ByVal bIsThread As Boolean, ByVal dPitchToll As Double, _
                            ByVal iTollID As Integer, ByVal iAngleBottom As Integer, _
                            ByVal strCallout As String, ByVal iuom As Integer, _
                            ByVal ithreadperinch As Integer, ByVal bApplyColor As Boolean, ByVal strColorInfo As String)
        'delta value is to recalculate position because
        'ray starts from origin of hole, so vector start before the part

        Dim setth As New HoleSimple
        Dim objHole1 As Object
        ' Code, unit system, thread, tolerance and colour follow the same rules as in
        ' addBlindHoleToPart; only the depth is derived differently.
        If strGas <> "" Then
            setth.isTypeGAS = True
            setth.GASValue = strGas
            setth.Code = strGas
        Else
            setth.Code = dDiam.ToString.Replace(",", ".").Trim
        End If
        If iuom = 0 Then
            setth.IsImperial = False
        Else
            setth.IsImperial = True
        End If
        setth.ThreadPerInch = ithreadperinch
        setth.isThrough = True
        ' The depth is the part's bounding size along the hole axis, so the hole always covers the
        ' whole part along that axis.
        ' (measured in page units, the hole's depth in millimetres or inches)
        setth.Depth = New ICAOCommon.UnitUtils().ConvertUnits(objPart.Page, getValueOfThrough(objPart, cIZDir.X, cIZDir.Y, cIZDir.Z), ICAOCommon.UnitUtils.ICUnit.ICModelUnits, If(iuom = 0, ICAOCommon.UnitUtils.ICUnit.ICMillimeter, ICAOCommon.UnitUtils.ICUnit.ICInch))
        ' The thread runs over the whole through depth.
        setth.ThreadDepth = setth.Depth

        If bIsThread = True Then
            setth.isThread = True
            setth.ThreadPitch = dPitchToll
            If strCallout <> "" Then
                setth.isCallout = True
                setth.Callout = strCallout
            Else
                setth.Callout = ""
            End If
        Else
            setth.HToll = dPitchToll
            setth.TollID = iTollID
            setth.ApplyHoleColor = bApplyColor
            setth.HoleColor = strColorInfo
        End If
        setth.Diameter = dDiam

        objHole1 = setth.CreateInPart(objPart)

        Dim dRx As Double
        Dim dRy As Double
        Dim dRz As Double
        Dim dRAng As Double
        Dim cPoint As New ICAOCommon.UnitUtils
        Dim dPx As Double
        Dim dPy As Double
        Dim dPz As Double
        dPx = cPoint.ConvertUnits(objPart.Page, cIZPoint.X, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dPy = cPoint.ConvertUnits(objPart.Page, cIZPoint.Y, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dPz = cPoint.ConvertUnits(objPart.Page, cIZPoint.Z, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        Utils.SetShapePosition(objHole1, dPx, dPy, dPz)
        getHoleRotation(objPart.Page, cIZPoint, cIZDir, dRx, dRy, dRz, dRAng)

        Utils.SetShapeRotation(objHole1, dRx, dRy, dRz, dRAng)

        'add dynamic bidirectional to the hole
        objHole1.update()
        ' The hole, then the first shape of the part's component collection selected by type 23,
        ' then the whole page are updated before the move behavior is set.
        objPart.Components(CType(23, EyeShapeComponentTypes)).Item(1).Shapes.Item(1).Update()

        objPart.Page.Update()

        SetHoleMoveBehavior(objHole1)


    End Sub
    '/****************************************
    '*Method:        getHoleRotation
    '*Description:  recalculation of the hole rotation
    '*in wich the hole is generated
    '****************************************/
    Private Sub getHoleRotation(ByVal objPage As Object, ByVal cIZPoint As interop.ICApiIronCAD.ZMathPoint, _
                                ByVal cIZDir As interop.ICApiIronCAD.ZMathVector, _
                                ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef dRangle As Double)

        ' Builds the transform that takes a frame at the origin pointing along +Z to the hit point
        ' pointing along cIZDir, and returns only its rotation as axis and angle. For example, a
        ' direction of (0,0,1) needs no turn, while (1,0,0) needs a quarter turn about the Y axis.
        Dim cYaxisZVector As New ICAOCommon.ICVector4d
        Dim cOrginVector As New ICAOCommon.ICVector4d
        Dim cDirVector As New ICAOCommon.ICVector4d
        Dim cTransPos As New ICAOCommon.ICVector4d
        Dim cPoint As New ICAOCommon.UnitUtils

        Dim dPx As Double
        Dim dPy As Double
        Dim dPz As Double

        dPx = cPoint.ConvertUnits(objPage, cIZPoint.X, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dPy = cPoint.ConvertUnits(objPage, cIZPoint.Y, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dPz = cPoint.ConvertUnits(objPage, cIZPoint.Z, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)


        cYaxisZVector.SetPosition(0, 0, 1)
        cOrginVector.SetPosition(0, 0, 0)
        cDirVector.SetPosition(cIZDir.X, cIZDir.Y, cIZDir.Z)
        cTransPos.SetPosition(dPx, dPy, dPz)

        Dim cTransMatrix As New ICAOCommon.ICMatrix4d
        cTransMatrix.SetRotationFromPtAndVecToPtAndVec(cOrginVector, cYaxisZVector, cTransPos, cDirVector)
        cTransMatrix.GetAxisAndAngle(drx, dry, drz, dRangle)
    End Sub
    '***********************************************************************
    '*Method:GetGlobalMtrxOfShape
    '************************************************************************
    Private Function GetGlobalMtrxOfShape(ByVal shape As Object) As ICAOCommon.ICMatrix4d

        ' Starts from the shape's own position transform; when the shape is found in the page
        ' tree, that transform is returned unchanged.
        Dim cshape As New ICAOCommon.ICShape
        Dim pmatrix As ICAOCommon.ICMatrix4d
        Dim Parentmtrx As ICAOCommon.ICMatrix4d
        Dim cSceneUtils As New ICAOCommon.SceneUtils
        Dim tmpShape1 As Object

        Dim tmpShape As Object
        cshape.Shape = shape
        pmatrix = cshape.PositionTransform
        tmpShape = Utils.XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)
        If tmpShape Is Nothing Then
            tmpShape1 = tmpShape
            Do
                cshape.Shape = tmpShape1.parent.instanceshape
                Parentmtrx = cshape.SizeboxToParentTransform
                pmatrix.MultiplySelfByMatrix(Parentmtrx)
            Loop While (tmpShape1.instanceshape.SystemID <> 0)

        End If
        Return pmatrix
    End Function

    '**********************************************************************
    '*Method: GetAnchorTranform
    '**********************************************************************
    Private Function GetAnchorMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d
        ' Returns the shape's anchor transform as read through ICShape.
        Dim cshape As New ICAOCommon.ICShape
        Dim pmatrix As ICAOCommon.ICMatrix4d
        cshape.Shape = shape
        pmatrix = cshape.AnchorTransform
        Return pmatrix
    End Function
    '**********************************************************************
    '*Method: GetGlobalPositionMtrxOfShape
    '*Precondition: Called for child Shape Nad parent should be page and it's a ICShape function
    '*Postcondition: computes the global position matrics(i.e; position matrix with its parents position matrix)
    '**********************************************************************
    Private Function GetPositionMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d
        ' Returns only the shape's own position transform with no parents applied;
        ' generateMultiHoles multiplies in the parent matrix itself.
        Dim cshape As New ICAOCommon.ICShape
        Dim pmatrix As ICAOCommon.ICMatrix4d
        cshape.Shape = shape
        pmatrix = cshape.PositionTransform
        Return pmatrix
    End Function
    '********************************************
    '*Method:GetShapeGlobalPosition
    '*Retrieve global position of specified shape
    '********************************************
    Private Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        Dim cshape As New ICAOCommon.ICShape
        Dim pmatrix As ICAOCommon.ICMatrix4d
        Dim Parentmtrx As ICAOCommon.ICMatrix4d
        Dim cSceneUtils As New ICAOCommon.SceneUtils
        Dim tmpShape1 As Object

        Dim tmpShape As Object
        ' dx, dy and dz are left untouched when the shape is not found in the page tree.
        tmpShape = Utils.XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)
        If tmpShape Is Nothing Then
            Exit Sub
        End If
        tmpShape1 = tmpShape
        cshape.Shape = shape
        pmatrix = cshape.PositionTransform
        ' Each pass moves up one tree level while the node's instance has a non-zero SystemID,
        ' then multiplies in that instance's size-box-to-parent transform, and the walk ends at
        ' the instance with SystemID 0. Any error ends the walk silently, and the translation
        ' gathered so far is returned.
        Try
            Do
                If tmpShape1.instanceshape.SystemID <> 0 Then
                    tmpShape1 = tmpShape1.parent
                    cshape.Shape = tmpShape1.instanceshape
                End If
                Parentmtrx = cshape.SizeboxToParentTransform
                pmatrix.MultiplySelfByMatrix(Parentmtrx)
            Loop While (tmpShape1.instanceshape.SystemID <> 0)
        Catch ex As Exception

        End Try
        pmatrix.GetTranslation(dx, dy, dz)
        cshape = Nothing
        cSceneUtils = Nothing
    End Sub
    '********************************************
    '*Method:GetShapeGlobalRotation
    '*Retrieve global rotation of specified shape
    '********************************************
    Private Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef dRangle As Double)
        Dim cshape As New ICAOCommon.ICShape
        Dim pmatrix As ICAOCommon.ICMatrix4d
        Dim Parentmtrx As ICAOCommon.ICMatrix4d
        Dim cSceneUtils As New ICAOCommon.SceneUtils
        Dim tmpShape1 As Object

        Dim tmpShape As Object
        tmpShape = Utils.XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)
        If tmpShape Is Nothing Then
            Exit Sub
        End If
        cshape.Shape = shape
        ' Same upward walk as GetShapeGlobalPosition, but it starts from the anchor transform and
        ' has no error handling, so a failure propagates to the caller. The result is read as an
        ' axis and an angle.
        pmatrix = cshape.AnchorTransform
        tmpShape1 = tmpShape
        Do
            If tmpShape1.instanceshape.SystemID <> 0 Then
                tmpShape1 = tmpShape1.parent
                cshape.Shape = tmpShape1.instanceshape
            End If
            Parentmtrx = cshape.SizeboxToParentTransform
            pmatrix.MultiplySelfByMatrix(Parentmtrx)
        Loop While (tmpShape1.instanceshape.SystemID <> 0)
        pmatrix.GetAxisAndAngle(drx, dry, drz, dRangle)
        cshape = Nothing
        cSceneUtils = Nothing
    End Sub


    '*********************************************************
    'Method: GetTreeShapeUser ID
    'Returns the instance of the shape for specified ID
    '*********************************************************

    Private Function GetTreeShapeUsingID(ByVal objPage As Object, ByVal lId As Long) As Object

        ' The search starts at the page's top-level shapes.
        Return findTShapeInScene(objPage.shape.ChildShapes, lId)

    End Function
    '*****************************************
    '*Method: findTShapeInScene
    '*Purpose: find part with the ID
    '*
    '*******************************************/
    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lId As Long) As Object
        Dim x As Long
        Dim returnedTreeShape As Object
        returnedTreeShape = Nothing

        If Not (pChildShapes Is Nothing) Then

            ' Depth-first search: each child is compared by TSID, and instance-type children are
            ' searched recursively before the next sibling, so the first match in that order wins.
            ' Nothing is returned when there is no match or the collection is Nothing.
            For x = 1 To pChildShapes.Count
                If (pChildShapes.Item(x).TSID = lId) Then
                    returnedTreeShape = pChildShapes.Item(x)
                    Exit For
                Else
                    If (returnedTreeShape Is Nothing) Then
                        If (pChildShapes.Item(x).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.eShapeTypeInstance) Then
                            returnedTreeShape = findTShapeInScene(pChildShapes.Item(x).ChildShapes, lId)
                        End If
                    End If
                End If
                If (Not (returnedTreeShape Is Nothing)) Then Exit For
            Next
        End If

        findTShapeInScene = returnedTreeShape
    End Function


    '******************************************************************************
    'Method: GetPointDistance
    'Purpose: Calculates distance between two given points
    '******************************************************************************
    Private Function GetPointDistance(ByVal cPointOne As ICAOCommon.ICVector4d, ByVal cPointTwo As ICAOCommon.ICVector4d) As Double
        Dim VectorX As Double
        Dim VectorY As Double
        Dim VectorZ As Double
        Dim distance As Double

        'Calculate the difference between the coordinates
        VectorX = cPointOne.X - cPointTwo.X
        VectorY = cPointOne.Y - cPointTwo.Y
        VectorZ = cPointOne.Z - cPointTwo.Z


        ' Straight-line distance over X, Y and Z only, ignoring the fourth component; for (0,0,0)
        ' and (3,4,0) it is 5.
        distance = Sqrt(Pow(VectorX, 2) + Pow(VectorY, 2) + Pow(VectorZ, 2))


        GetPointDistance = distance

    End Function
    '****************************************************************************
    '*Method: getValueOfThrough
    '****************************************************************************
    Private Function getValueOfThrough(ByVal objPart As Object, ByVal dblX As Double, ByVal dblY As Double, ByVal dblz As Double) As Double
        'compute the thickness of the part to ensure has enought quote
        Dim width As Double
        Dim height As Double
        Dim depth As Double
        Dim withMax As Double
        width = 0
        height = 0
        depth = 0
        withMax = 0


        ' The code pairs width with X, height with Y and depth with Z when choosing the extent
        ' below.
        Call Utils.GetSizeDim(objPart, width, height, depth)

        withMax = 0

        ' A nearly axis-aligned direction, with a component above 0.999 (within about 2.6 degrees
        ' of the axis), uses that single extent. Otherwise the largest extent among the axes whose
        ' component exceeds 0.1 is used: for (0.7, 0.7, 0) with width 40, height 60 and depth 10
        ' the result is 60. For a unit direction at least one component is above 0.57, so the
        ' result is 0 only if the chosen extents are 0.
        If (Abs(dblX) > 0.999) Then
            withMax = width
        ElseIf (Abs(dblY) > 0.999) Then
            withMax = height
        ElseIf (Abs(dblz) > 0.999) Then
            withMax = depth
        Else
            'this condition is valid only for non panel component
            If Abs(dblX) > 0.1 And width >= withMax Then
                withMax = width
            End If

            If Abs(dblY) > 0.1 And height >= withMax Then
                withMax = height
            End If

            If Abs(dblz) > 0.1 And depth >= withMax Then
                withMax = depth
            End If

        End If
        Return withMax
    End Function
    '*****************************************
    '*Method: SetHoleMoveBehavior
    '*Purpose: add shift behavior for the part
    '*
    '*******************************************/
    Private Sub SetHoleMoveBehavior(ByVal objShape As Object)
        'add dynamic bidirectional to the hole
        Dim objBeh As Object
        ' The first existing behavior component is reused, so repeated calls do not stack
        ' components.
        If objShape.Components(EyeShapeComponentTypes.eBehaviorComponent).Count = 0 Then
            objBeh = objShape.Components(EyeShapeComponentTypes.eBehaviorComponent).Add
        Else
            objBeh = objShape.Components(EyeShapeComponentTypes.eBehaviorComponent).Item(1)
        End If
        objBeh.Variable(EyeBehaviorComponentVariables.eBehaviorVariableBehavior).Value = 4
        ' The two shifts cancel out, moving the hole one unit along X and straight back, so it
        ' ends where it was placed.
        objShape.Shift(1, 0, 0, True)
        objShape.Shift(-1, 0, 0, True)


    End Sub
    '/****************************************
    '*Method:        getGlobalHitPoint
    '* returns the hitPoint of the object
    '* the point hitting is recalculate base on 
    '* all part parents
    '****************************************/
    Private Sub getGlobalHitPoint(ByVal objPage As Object, ByVal cZrayResult As interop.ICApiIronCAD.IZRayTestResult, _
                                    ByRef dGx As Double, ByRef dGy As Double, ByRef dGz As Double)
        Dim partShapeGraph As Object
        Dim instanceShape As Object
        Dim dpx As Double
        Dim dpy As Double
        Dim dpz As Double

        Dim dRx As Double
        Dim dRy As Double
        Dim dRz As Double
        Dim dRAng As Double

        Dim cTransform As ICAOCommon.ICTransform
        Dim cPositionMtrx As ICAOCommon.ICMatrix4d
        Dim CParentMatrix As ICAOCommon.ICMatrix4d
        ' The part is found by the hit's element ID; if no tree shape matches, the next line
        ' raises an error.
        partShapeGraph = GetTreeShapeUsingID(objPage, cZrayResult.HitElement.Id)
        instanceShape = partShapeGraph.instanceshape
        Dim cUnitUtils As New ICAOCommon.UnitUtils
        ' The hit point is converted from metres to page units so the result can be compared with
        ' cNewPoint.
        dpx = cUnitUtils.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dpy = cUnitUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        dpz = cUnitUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.DISTANCE_M, ICAOCommon.UnitUtils.ICUnit.ANGLE_DEGREES)
        cTransform = New ICAOCommon.ICTransform
        cTransform.SetPosition(dpx, dpy, dpz)

        Dim cShape As New ICAOCommon.ICShape
        cShape.Shape = instanceShape
        CParentMatrix = cShape.SizeboxToParentTransform
        cPositionMtrx = New ICAOCommon.ICMatrix4d

        ' The rotation of the part instance's size-box-to-parent transform is read as axis and
        ' angle.
        cPositionMtrx.MultiplySelfByMatrix(CParentMatrix)


        cPositionMtrx.GetAxisAndAngle(dRx, dRy, dRz, dRAng)

        Dim cRotAxis As ICAOCommon.ICVector4d
        Dim dPosMtrx As ICAOCommon.ICMatrix4d
        Dim dParMatx As ICAOCommon.ICMatrix4d
        Dim dSceneUtils As New ICAOCommon.SceneUtils

        'Convert the units to real values in order to return real position

        cRotAxis = New ICAOCommon.ICVector4d
        dPosMtrx = New ICAOCommon.ICMatrix4d

        cRotAxis.X = dRx
        cRotAxis.Y = dRy
        cRotAxis.Z = dRz

        ' The hit becomes a transform with that rotation and the hit position, and the instance's
        ' size-box-to-parent transform is applied once before the walk.
        dPosMtrx.SetRotationAboutArbitraryAxis(cRotAxis, dRAng, True)
        dPosMtrx.SetTranslation(dpx, dpy, dpz, False)

        Dim shapeBox As ICAOCommon.ICShape
        shapeBox = New ICAOCommon.ICShape
        shapeBox.Shape = instanceShape
        dParMatx = shapeBox.SizeboxToParentTransform
        dPosMtrx.MultiplySelfByMatrix(dParMatx)
        Dim g As Object
        g = partShapeGraph
        ' The walk up the tree matches GetShapeGlobalPosition: each level with a non-zero SystemID
        ' moves to its parent and multiplies in that parent's transform, stopping at SystemID 0,
        ' and any error ends it silently.
        Try
            Do

                If g.instanceshape.SystemID <> 0 Then
                    g = g.parent
                    shapeBox.Shape = g.instanceshape
                End If
                dParMatx = shapeBox.SizeboxToParentTransform
                dPosMtrx.MultiplySelfByMatrix(dParMatx)
            Loop While g.instanceshape.SystemID <> 0
        Catch ex As Exception

        End Try

        ' The translation is the page-unit point that generateMultiHoles compares with cNewPoint
        ' to get entry and exit distances.
        dPosMtrx.GetTranslation(dGx, dGy, dGz)

    End Sub
End Module
