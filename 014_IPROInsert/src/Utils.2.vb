Imports IronCADCOMInterop
Imports interop.ICApiIronCAD

''' <summary>The helpers 014 calls that the linked UTILS (003's) does not hold.</summary>
Partial Module UTILS

    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        Dim objPos As Object = shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
        RotX = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Value
        RotY = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Value
        RotZ = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Value
        RotAngle = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Value
    End Sub

    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        With shape.Components(EyeShapeComponentTypes.eUDC).Item(1)
            .Variable(EyeSizeboxComponentVariables.eBoxLength).Value = lung
            .Variable(EyeSizeboxComponentVariables.eBoxWidth).Value = Width
            .Variable(EyeSizeboxComponentVariables.eBoxHeight).Value = alt
        End With
    End Sub

    Public Function XFormTShapeToIZElement(ByVal cIZDoc As IZDoc, ByVal objTShape As Object) As IZElement
        Try
            Return CType(cIZDoc, IZSceneDocUtility).GetElementById(objTShape.tsid)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>The user's library of parts to insert: the suite's library folder.</summary>
    Public Function GetUserLibraryFolder() As String
        Return GetLibraryFolder()
    End Function

End Module
