Imports interop

Module HoleUtils


    ''' <summary>
    ''' Casts a ray from the hole shape's origin along its rotated local X axis and returns the
    ''' first other element hit that interferes with the hole element. Returns Nothing if no
    ''' application object is found or nothing qualifies.
    ''' </summary>
    Public Function FindElementToDrill(ByVal objShapeSeeger As Object, ByVal cIZElemSeeger As ICApiIronCAD.IZElement) As ICApiIronCAD.IZElement

        Dim objHitElem As ICApiIronCAD.IZElement = Nothing
        Dim posX, posY, posZ, VecAxisX, VecAxisY, VecAxisZ, lAngle As Double
        Dim rayTestContext As ICApiIronCAD.ZRayTestContext = New ICApiIronCAD.ZRayTestContext
        Dim rayTestResult As ICApiIronCAD.IZRayTestResult = Nothing
        Dim oDoc As ICApiIronCAD.IZSceneDoc
        Dim oDocIronCAD As ICApiIronCAD.IZSceneDocUtility
        Dim oArray, pListOfCandidates As ICApiIronCAD.IZArray
        Dim oMathUtility As ICApiIronCAD.IZMathUtility
        Dim arrayLength, index As Long
        Dim oHitElement As ICApiIronCAD.IZElement
        Dim oPartFace As ICApiIronCAD.IZPart
        Dim pierceElement As Boolean
        Dim oApp As ICApiIronCAD.IZBaseApp


        FindElementToDrill = Nothing
        'get the transformation on the child
        Dim oInstChild As ICApiIronCAD.IZSceneElement = cIZElemSeeger
        Dim transformMatrix As ICApiIronCAD.ZMathMatrix = oInstChild.GetTransformToGlobal
        Dim IcMatrix As ICAOCommon.ICMatrix4d
        Dim vec As ICAOCommon.ICVector4d
        vec = Nothing

        'Get the instanced part's transform in local coords
        IcMatrix = Utils.GetMatrix4dFromArray(transformMatrix.Data, objShapeSeeger.page)
        'Get the rotation about its Global axes
        IcMatrix.GetVectorAxisAndAngle(vec, lAngle)

        'get the translation of array in x,y,z
        IcMatrix.GetTranslation(posX, posY, posZ)

        '===== Calculate direction vector 
        'get the direction of the child
        Dim directionVector As New ICAOCommon.ICVector4d
        'Set a vector in the X axis
        directionVector.SetPosition(1, 0, 0)
        'Rotate the vector so it that is in the same direction as the child
        directionVector.RotateAboutArbitraryAxis(vec, lAngle)

        On Error Resume Next
        ' Errors are ignored here so a missing ZIronCADApp property falls through to ZInovateApp.
        ' If neither exists, the function returns Nothing.
        oMathUtility = objShapeSeeger.page.Application.ZIronCADApp
        If (oMathUtility Is Nothing) Then
            oMathUtility = objShapeSeeger.Page.Application.ZInovateApp
        End If
        If (oMathUtility Is Nothing) Then
            Exit Function
        End If


        Dim temp(3) As Double
        '==== Create a math point using ID=point position

        temp(0) = posX
        temp(1) = posY
        temp(2) = posZ

        Dim mathPt As ICApiIronCAD.ZMathPoint

        ' temp is used only to create the point. Its coordinates are overwritten below with values
        ' converted to metres, the unit the ray test takes.
        mathPt = oMathUtility.CreateMathPoint(temp)

        'Convert the units to global

        mathPt.X = Utils.ConvertFromPageUnitToUnit(objShapeSeeger.page, posX, ICAOCommon.UnitUtils.ICUnit.icDistanceMM)
        mathPt.Y = Utils.ConvertFromPageUnitToUnit(objShapeSeeger.page, posY, ICAOCommon.UnitUtils.ICUnit.icDistanceMM)
        mathPt.Z = Utils.ConvertFromPageUnitToUnit(objShapeSeeger.page, posZ, ICAOCommon.UnitUtils.ICUnit.icDistanceMM)

        '==== Create the vector using ID vector direction

        Dim mathVec As ICApiIronCAD.ZMathVector
        ' The vector is created from the position values, then every component is replaced by the
        ' direction.
        mathVec = oMathUtility.CreateMathVector(temp)
        ' The direction is the unit X axis rotated, so its length stays 1.
        mathVec.X = directionVector.X
        mathVec.Y = directionVector.Y
        mathVec.Z = directionVector.Z


        'Find the active document
        On Error Resume Next
        oApp = objShapeSeeger.page.Application.ZIronCADApp
        If (oApp Is Nothing) Then
            oApp = objShapeSeeger.Page.Application.ZInovateApp
        End If
        If (oApp Is Nothing) Then
            Exit Function
        End If

        On Error GoTo 0
        oDoc = oApp.ActiveDoc
        oDocIronCAD = CType(oDoc, ICApiIronCAD.IZSceneDocUtility)
        ' The hole shape stays suppressed while the ray is cast. It is switched back on once the
        ' ray test has returned.
        objShapeSeeger.suppressed = True
        objShapeSeeger.page.update()

        ' At most 500 hits are collected, so a very long ray can miss elements beyond that count.
        rayTestContext.MaxHitNumber = 500
        rayTestContext.RayDirection = mathVec
        rayTestContext.RayPoint = mathPt
        rayTestContext.RayRadius = 0.001 'meters
        rayTestContext.RayTestRequestTypes = 22

        ' The hole element itself is used for the interference check against each hit.
        oPartFace = cIZElemSeeger

        oArray = oDocIronCAD.RayTest(rayTestContext)
        arrayLength = 0

        If Not (oArray Is Nothing) Then
            ' Errors stay ignored for the whole loop. A failing Get or CheckInterference just
            ' moves on to the next hit.
            On Error Resume Next

            oArray.Count(arrayLength)


            'if there is no error then embedding is possible
            objShapeSeeger.suppressed = False
            objShapeSeeger.page.update()

            ' Results are zero-based. If Count fails, arrayLength stays 0 and the loop is skipped.
            For index = 0 To arrayLength - 1

                oArray.Get(index, rayTestResult)

                If Not (rayTestResult Is Nothing) Then
                    oHitElement = rayTestResult.HitElement

                    ' Make sure that the element isn't NULL
                    If Not (oHitElement Is Nothing) Then

                        ' Make sure that the elements are not the same
                        If oHitElement.Id <> cIZElemSeeger.Id Then

                            ' Check whether the hit element interferes with the part
                            oPartFace.CheckInterference(oHitElement, pierceElement, pListOfCandidates)

                            ' Hits are checked in the order the ray test returns them, and the
                            ' first one that interferes wins.
                            If pierceElement = True Then
                                ' Return the hit element
                                FindElementToDrill = oHitElement
                                Exit Function
                            End If
                        End If
                    End If
                End If

            Next
        End If

        'if there is no error then embedding is possible
        objShapeSeeger.suppressed = False

    End Function


    ''' <summary>
    ''' Walks the tree recursively and appends matches to the collection the caller supplies. The
    ''' collection is never cleared and nothing is de-duplicated.
    ''' </summary>
    Public Sub getCollectionOfHolesUsingID(ByVal pChildShapes As Object, ByVal lID As Long, ByVal objHoleCollection As Collection)
        'This function returns a collection of the holes (objects only of Holes attribute) found in the part with the given ID
        ' Returns a Collection of IZInstanceShape's  which are inside a part. nested inside one another
        If (Not pChildShapes Is Nothing) Then
            Dim iIndex As Integer
            Dim vVarVariables As Object
            ' Child shape items are one-based.
            For iIndex = 1 To pChildShapes.Count ' Iterate through list of child shapes
                ' Assemblies, regular parts and variable shapes are containers, so only their
                ' children are searched. Types of 0 or below are skipped.
                If pChildShapes.Item(iIndex).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.Eye_1StChild Or pChildShapes.Item(iIndex).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.eAssembly Then
                    getCollectionOfHolesUsingID(pChildShapes.Item(iIndex).ChildShapes, lID, objHoleCollection)
                ElseIf pChildShapes.Item(iIndex).InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.icShapeVariable Then
                    getCollectionOfHolesUsingID(pChildShapes.Item(iIndex).ChildShapes, lID, objHoleCollection)
                    'Ignore the shape type of the root Nodes of the trees so 
                ElseIf pChildShapes.Item(iIndex).InstanceShape.Type > 0 Then
                    'Search for the variables components which have the ObjectTypeProgID and the ObjectID of this hole to be found
                    If pChildShapes.Item(iIndex).InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Eye_Component_Variables).Count > 0 Then
                        ' Only the first variable set is checked. A shape matches when variable
                        ' names 0 and 1 are "IronPRO" and "HORing" and variable value 2 equals
                        ' lID.
                        vVarVariables = pChildShapes.Item(iIndex).InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.Eye_Component_Variables).Item(1)
                        'check Eyeshape for ironPRO Assembly and HORing Code
                        If (vVarVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.icVariableComponentName, 0).value = "IronPRO" And _
                            vVarVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.icVariableComponentName, 1).value = "HORing") Then
                            'Check eyeshape for to be found Collar ID
                            If (vVarVariables.Variable(IronCADCOMInterop.EyeVariableComponentVariables.icVariableComponentValue, 2).value = lID) Then
                                objHoleCollection.Add(pChildShapes.Item(iIndex).InstanceShape)
                            End If
                        End If
                    End If
                End If
            Next iIndex
        End If
    End Sub

End Module
