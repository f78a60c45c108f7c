' Splits selected IntelliShapes out of their part into a new part when they are dragged and
' dropped, and only after a license check passes. It also holds helpers for the solid/void state
' and position matrices of shapes. OnDragDropSplitShapes resolves the application root and
' verifies the license, then calls SplitSelectedShapes. That method checks the first selected
' shape and hands the whole selection to SplitIntelliShapes, which builds a sibling part, moves or
' copies the valid shapes into it, and removes the emptied source part. isThisIShapeValid is the
' shared type filter, and GetShapePosMatrix supplies the source matrix that setShapePosition
' re-expresses relative to a destination part.
Option Explicit On
Imports System.Runtime.InteropServices

Imports TalreNia
Imports GARSAVIKLic = IPROMain.IPROLic
Imports GARSAVIKGetICOpenDialogs
Imports ICAOCommon
Imports interop.ICApiIronCAD
Imports IronCADCOMInterop

Partial Public Class ShapeUtils

#Region "Shapes Solid Or Void"
    ' //--------------------------------
    Private Sub setShapeSolidState(objShape As Object, iSolid As Integer)
        ' ' //--------------------------------
        Dim objSolidComponent = Nothing
        ' Extrusion, revolution and sweep shapes share the profile 3D component, while the other
        ' types each use their own component; any other type leaves objSolidComponent as Nothing,
        ' so nothing is written.
        If (objShape.Type = EyeShapeTypes.eyeS3DProfileExtrusionShape) _
            Or (objShape.Type = EyeShapeTypes.eyeS3DProfileRevolutionShape) Or _
              (objShape.Type = EyeShapeTypes.eyeS3DProfileSweepShape) Then
            objSolidComponent = objShape.Components(EyeShapeComponentTypes.eyeSCProfile3DType).Item(1)

        ElseIf objShape.Type = EyeShapeTypes.eyeSDBMemberShape Then
            objSolidComponent = objShape.Components(EyeShapeComponentTypes.eyeSCDBMemberType).Item(1)

        ElseIf objShape.Type = EyeShapeTypes.eyeSPart Then
            objSolidComponent = objShape.Components(EyeShapeComponentTypes.eyeSCPartType).Item(1)

        ElseIf objShape.Type = EyeShapeTypes.eyeSLoft Then
            objSolidComponent = objShape.Components(EyeShapeComponentTypes.eyeSCLoftType).Item(1)

        End If

        If Not objSolidComponent Is Nothing Then
            ' iSolid is written unchanged into the component's solid variable, with no check on
            ' its range.
            objSolidComponent.Variable(EyeSolidComponentVariables.eyeSolidConVar).value = iSolid 'set it solid
        End If

    End Sub

    ' //--------------------------------
    Private Function isThisIShapeValid(ByVal objShape) As Boolean
        ' ' //--------------------------------
        If (objShape.Type = EyeShapeTypes.eyeS3DProfileExtrusionShape) Or _
           (objShape.Type = EyeShapeTypes.eyeS3DProfileRevolutionShape) Or _
           (objShape.Type = EyeShapeTypes.eyeSDBMemberShape) Or _
           (objShape.Type = EyeShapeTypes.eyeSPart) Or _
           (objShape.Type = EyeShapeTypes.eyeSLoft) Or _
           (objShape.Type = EyeShapeTypes.eyeS3DProfileSweepShape) Then

            ' These are the same six shape types that setShapeSolidState can reach a solid
            ' component for.
            isThisIShapeValid = True
        Else
            isThisIShapeValid = False
        End If

    End Function 'isThisIShapeValid


#End Region
    ' //-------------------------------------
    Private Function setShapePosition(objSourcePart As Object, objDestPart As Object, objSourceShape As Object, Optional objPos As ICPosition = Nothing) As Boolean

        ' The source shape's placement is built from its position and normal combined with its
        ' part's transform, so it is expressed in the part's parent frame.
        Dim matSourceTransform = GetShapePosMatrix(objSourcePart, objSourceShape)

        'Get the source axis and angle
        Dim posX, posY, posZ As Double
        matSourceTransform.GetTranslation(posX, posY, posZ)
        Dim axisX, axisY, axisZ, angle As Double
        matSourceTransform.GetAxisAndAngle(axisX, axisY, axisZ, angle)

        'Get the destination LCS
        Dim vecRotAxis = New ICAOCommon.ICVector4d
        ' A temporary ICShape wrapper is used only to read the destination part's
        ' SizeboxToParentTransform.
        Dim objTempShape As New ICShape
        objTempShape.Shape = objDestPart
        Dim mat As ICMatrix4d = objTempShape.SizeboxToParentTransform
        'get the position and angle 
        Dim offsetX, offsetY, offsetZ As Double
        Dim offsetAngle As Double
        mat.GetTranslation(offsetX, offsetY, offsetZ)
        mat.GetVectorAxisAndAngle(vecRotAxis, offsetAngle)

        Dim matOffset As ICMatrix4d

        Dim vecPath = New ICAOCommon.ICVector4d
        ' The offset is taken in the parent frame and then rotated back by the destination angle;
        ' for example, a source at (10,0,0) and a destination at (4,0,0) with zero angle gives
        ' (6,0,0).
        vecPath.SetPosition(posX - offsetX, posY - offsetY, posZ - offsetZ)
        'Get the point with the angle. Rotating around the vector axis
        vecPath.RotateAboutArbitraryAxis(vecRotAxis, -offsetAngle)
        'finally get the x and y and z offset
        vecPath.GetPosition(posX, posY, posZ)

        'Now transform this matrix back to origin of the destination part
        matOffset = New ICMatrix4d
        ' The same inverse rotation is applied to the orientation so the axis and angle are
        ' relative to the destination; translation is handled separately through vecPath.
        matOffset.SetRotationAboutArbitraryAxis(vecRotAxis, -offsetAngle, False)

        matSourceTransform.MultiplySelfByMatrix(matOffset)

        ' The axis and angle read earlier are overwritten here with the values after the
        ' destination rotation has been removed.
        matSourceTransform.GetAxisAndAngle(axisX, axisY, axisZ, angle)


        ' The results go into the caller's ICPosition, and the function returns True on every path
        ' that reaches this point.
        objPos.PosX = posX
        objPos.PosY = posY
        objPos.PosZ = posZ
        objPos.RotX = axisX
        objPos.RotY = axisY
        objPos.RotZ = axisZ
        objPos.RotAngle = angle

        Return True


    End Function

    ' //-----------------------------------------------------------------------
    Private Function GetShapePosMatrix(objPart, objShape) As ICAOCommon.ICMatrix4d
        'New busines
        'Let's start,

        '1. Let's put the Cdim origin point in the LCS origin.
        Dim origin As ICVector4d
        Dim offsetX, offsetY, offsetZ As Double
        ' //get the position
        Utils.GetShapePosition(objShape, offsetX, offsetY, offsetZ)
        origin = New ICVector4d
        origin.SetPosition(offsetX, offsetY, offsetZ)

        '2. Let's align the Cdim normal vector with the LCS Z axis
        Dim xNorm, yNorm, zNorm As Double
        'the normal at start of the user defined path
        objShape.GetNormal(xNorm, yNorm, zNorm)
        'now create an ICVector4d with this result and normalize it
        Dim vecNorm = New ICVector4d
        vecNorm.SetPosition(xNorm, yNorm, zNorm)
        vecNorm.Normalize()
        'the reference vector
        Dim vecZAxis = New ICVector4d
        vecZAxis.SetPosition(0, 0, 1)
        'Create the final matrix
        Dim vecNullPoint = New ICVector4d
        vecNullPoint.SetPosition(0, 0, 0)

        'setting the matrix to go to the UDP origin and normal alignment
        GetShapePosMatrix = New ICMatrix4d
        ' Maps the frame whose origin is (0,0,0) with its Z axis onto the shape's own position and
        ' unit normal.
        GetShapePosMatrix.SetRotationFromPtAndVecToPtAndVec(vecNullPoint, vecZAxis, origin, vecNorm)

        'end new business

        Dim objShapeTmp As Object = New ICShape
        'let's multiply the matrix by the psp to hjs transform.
        objShapeTmp.shape = objPart
        Dim matInvShapePosition As ICMatrix4d = objShapeTmp.SizeboxToParentTransform
        ' Combining this with the part's sizebox-to-parent transform places the shape frame in the
        ' part's parent frame.
        GetShapePosMatrix.MultiplySelfByMatrix(matInvShapePosition)

        'The result from a simple translation is different than[the other functio]
        Dim transX, transY, transZ As Double
        Dim axisX, axisY, axisZ As Double
        Dim angle As Double
        GetShapePosMatrix.GetTranslation(transX, transY, transZ)
        GetShapePosMatrix.GetAxisAndAngle(axisX, axisY, axisZ, angle)
        Dim vecPosTest As ICVector4d
        ' When the product still equals the part transform alone, the translation is replaced by
        ' the shape origin mapped through that transform.
        If matInvShapePosition.IsMatrixEqual(GetShapePosMatrix) Then
            vecPosTest = matInvShapePosition.MultiplyByPoint(origin)
            vecPosTest.GetPosition(transX, transY, transZ)
            GetShapePosMatrix.SetTranslation(transX, transY, transZ, False)
        End If

    End Function

#Region "New Draw/Drop"

    ' //------------------------------------------------------------------
    Public Sub OnDragDropSplitShapes(ByVal pDragDropHook As Object)
        ' //--------------------------------------------------------------------

        Dim objProtection = New GARSAVIKLic
        Dim lAppSign, lRecognize As Long
        Dim iAppVersion As Boolean = False

        ' The hook is late bound, so application, page and RightButtonDown are resolved at run
        ' time.
        Dim app = pDragDropHook.application

        Dim ic As IZBaseApp = Nothing
        ' Exceptions are swallowed so that the older property can still be tried below.
        Try
            'new way
            ic = app.ZIronCADApp
        Catch excp As Exception
            'do nothing
        End Try
        ' get the ICRoot, support older way for backward compatibility
        Try
            'old way
            If ic Is Nothing Then
                ' If both properties fail, ic stays Nothing and is still passed to the add-in
                ' license check.
                ic = app.ZInovateApp
            End If
        Catch excp As Exception
            'do nothing
        End Try

        ' There are two license paths: the add-in build accepts only the two listed license types,
        ' and other builds verify a license file in the application folder.
        If objProtection.IsIronCADAddinVersion Then
            objProtection.SilentMode = False
            Select Case objProtection.VerifyIronCADAddInLicense(ic)
                Case GARSAVIKLic.LicenseAddinType.LT_HYDRO_CVT, GARSAVIKLic.LicenseAddinType.LT_HYDRO_AUSAF_CNS
                    iAppVersion = True
                Case Else
                    ' Do nothing for now
            End Select
        Else
            objProtection.SilentMode = False
            lAppSign = objProtection.verifyLicense(Utils.GetAppFolder() & "\" & "IronPROXT.lic", "", lRecognize)
            ' The check passes only when the returned signature minus the recognition value equals
            ' this fixed constant.
            If (lAppSign - lRecognize) <> 15061985 Then
                iAppVersion = False
            Else
                iAppVersion = True
            End If

        End If

        objProtection = Nothing

        ' A failed license check ends the drop silently, with no message and no split.
        If Not iAppVersion Then Exit Sub
        SplitSelectedShapes(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SplitSelectedShapes(ByVal pDragDropHook As Object)

        Dim objPage = pDragDropHook.page
        ' Only shape items are taken from the selection.
        Dim objShapesSelected = objPage.SelectedItems(EyeSelectedItemsTypes.eyeSelectedItemsShapes)
        If objShapesSelected.Count > 0 Then
            'Does the selected Item respect all prereqs
            If isThisIShapeValid(objShapesSelected.Item(1)) = True Then
                ' Holding the right mouse button means copy, which keeps the originals; otherwise
                ' the shapes are moved.
                SplitIntelliShapes(objShapesSelected, pDragDropHook.RightButtonDown)
            End If
        End If


    End Sub

    ' //--------------------------------------------------------------------------
    Private Sub SplitIntelliShapes(ByVal objShapesSelected As Object, ByVal bCopy As Boolean)
        ' //--------------------------------------------------------------------------
        Dim objShapePart
        Dim objShapeCommonPart, objShapeA, objPartA, objShapeEnsemble
        Dim objSceneUtils As New SceneUtils
        ' The parent of the first selected shape is treated as the source part for every selected
        ' shape.
        objShapePart = objSceneUtils.GetShapeParent(objShapesSelected.Item(1))

        ' The new part is added to the history of the source part's parent, which makes it a
        ' sibling of the source part.
        objShapeCommonPart = objSceneUtils.GetShapeParent(objShapePart)
        objShapeEnsemble = objSceneUtils.GetShapeHistory(objShapeCommonPart)
        objPartA = objShapeEnsemble.Shapes(EyeShapeTypes.eyeSPart).Add()
        ' The new part takes the source part's placement and is set to move with its parent before
        ' any shapes are inserted.
        SetEqualPosition(objShapePart, objPartA)
        setMoveBehavior(objPartA)
        Dim objCompositeComp = objPartA.Components(EyeShapeComponentTypes.eyeSCCompositeType).Item(1)

        Dim iI As Integer

        For iI = 1 To objShapesSelected.Count
            If isThisIShapeValid(objShapesSelected.Item(iI)) = True _
            Then
                ' Each valid shape is inserted into the new part's composite component; the return
                ' value is kept but not used.
                objShapeA = objCompositeComp.InsertShape(objShapesSelected.Item(iI))
            End If
        Next 'iI

        ' The new part is updated before the originals are deleted.
        objPartA.Update()
        If bCopy = False Then
            For iI = 1 To objShapesSelected.Count
                If isThisIShapeValid(objShapesSelected.Item(iI)) = True Then
                    objSceneUtils.DeleteShape(objShapesSelected.Item(iI))
                End If
            Next 'iI
            ' A source part whose composite is left with no shapes is removed as well.
            If objShapePart.Components(EyeShapeComponentTypes.eyeSCCompositeType).Item(1).Shapes.Count = 0 Then
                objSceneUtils.DeleteShape(objShapePart)
            End If

        End If

    End Sub

#End Region
    Private Sub setMoveBehavior(objShape)
        Dim objMvComponent

        ' An existing move behavior component is reused; when there is none, one is added, so the
        ' shape ends up with exactly one component set to move with its parent.
        If objShape.Components(EyeShapeComponentTypes.eyeSCMoveBehaviorType).Count = 0 Then
            objMvComponent = objShape.Components(EyeShapeComponentTypes.eyeSCMoveBehaviorType).Add()
        Else
            objMvComponent = objShape.Components(EyeShapeComponentTypes.eyeSCMoveBehaviorType).Item(1)
        End If
        objMvComponent.Variable(EyeBehaviorComponentVariables.eyeBehaviorConVar).Value = EyeMoveBehaviorTypes.eyeMBTMoveWithParent
    End Sub

End Class
