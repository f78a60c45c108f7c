Imports IronCADCOMInterop
Imports ICAOCommon

''' <summary>The helpers IPRODrill calls through Utils, which this part did not hold.</summary>
Module Utils

    ''' <summary>Removes the expressions of the shape's position, so the values written next stay.</summary>
    Sub ClearShapeExpressionPosition(ByVal objShape As Object)
        Dim oPositions As Object = objShape.Components(CType(4, EyeShapeComponentTypes)).Item(1)
        For i As Integer = 1 To 9
            oPositions.Variable(CType(i, EyePositionAndAnchorComponentVariables)).Expression = ""
        Next
    End Sub

    ''' <summary>The SystemIDs of the shape and its ancestors, from the top, joined by "\".</summary>
    Function GetShapeSystemPath(ByVal objShape As Object) As String
        Dim cSceneUtil As New SceneUtils
        Dim sPath As String = CStr(objShape.SystemID)
        Dim objParent As Object = cSceneUtil.GetShapeParent(objShape)
        Do While objParent IsNot Nothing AndAlso objParent.SystemID <> 0
            sPath = objParent.SystemID & "\" & sPath
            objParent = cSceneUtil.GetShapeParent(objParent)
        Loop
        Return sPath
    End Function

    ''' <summary>
    ''' Tags the shape as a drill hole in its attribute component: the tag as text 1, the drill's
    ''' path as text 2 (GetIDData) and the drilled container's tsid as number 0
    ''' (RemoveDrillHolesCreatedByTShape).
    ''' </summary>
    Sub SetIDData(ByVal objShape As Object, ByVal sShapeID As String, ByVal lID As Long)
        Dim objAttributes As Object
        If objShape.Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
            objAttributes = objShape.Components(CType(34, EyeShapeComponentTypes)).Item(1)
        Else
            objAttributes = objShape.Components(CType(34, EyeShapeComponentTypes)).Add
        End If
        objAttributes.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "PRODrillHole"
        objAttributes.Variable(CType(2, EyeVariableComponentVariables), 2).Value = sShapeID
        objAttributes.Variable(CType(1, EyeVariableComponentVariables), 0).Value = lID
    End Sub

    ''' <summary>
    ''' The position transform of the tree shape's instance times the sizebox-to-parent transforms
    ''' of its ancestors, up to the first one whose SystemID is 0.
    ''' </summary>
    Function GetGlobalMtrxOfShape(ByVal objTreeShape As Object) As ICMatrix4d
        Dim cShape As New ICShape
        Dim cSceneUtil As New SceneUtils
        Dim objShape As Object = objTreeShape.InstanceShape
        cShape.Shape = objShape
        Dim cMtrxGlob As ICMatrix4d = cShape.PositionTransform
        Dim objParent As Object = objShape
        Do
            If objParent.SystemID <> 0 Then
                objParent = cSceneUtil.GetShapeParent(objParent)
                cShape.Shape = objParent
            End If
            cMtrxGlob.MultiplySelfByMatrix(cShape.SizeboxToParentTransform)
        Loop While objParent.SystemID <> 0
        Return cMtrxGlob
    End Function

    ''' <summary>The same walk as GetGlobalMtrxOfShape, mirrored where the chain is mirrored.</summary>
    Function GetGlobalMtrxOfShape1(ByVal objTreeShape As Object) As ICMatrix4d
        Dim cMtrxGlob As ICMatrix4d = GetGlobalMtrxOfShape(objTreeShape)
        If cMtrxGlob.Determinant < 0 Then mirrorTheMatrix(cMtrxGlob, 1)
        Return cMtrxGlob
    End Function

    Function GetAnchorMtrx(ByVal shape As Object) As ICMatrix4d
        Dim cShape As New ICShape
        cShape.Shape = shape
        Return cShape.AnchorTransform
    End Function

    ''' <summary>
    ''' Applies the reflection of the given mirror state (1, 2 or 3: about the X, Y or Z axis) to
    ''' pMtx in place; 0 leaves it as it is.
    ''' </summary>
    Sub mirrorTheMatrix(ByVal pMtx As ICMatrix4d, ByVal nMirror As Integer)
        If nMirror < 1 OrElse nMirror > 3 Then Exit Sub
        Dim cReflection As New ICMatrix4d
        For i As Integer = 0 To 3
            cReflection.Value(i, i) = If(i = nMirror - 1, -1, 1)
        Next
        pMtx.AppendTransform(cReflection)
    End Sub

End Module
