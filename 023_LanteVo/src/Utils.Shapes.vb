Imports IronCADCOMInterop

' The helpers of the Utils module (linked from 015) that this part calls and 015 does not hold.
Partial Module Utils

    ''' <summary>
    ''' Finds the tree shape whose InstanceShape is pShape, depth first through assemblies and
    ''' parts (types 1 and 3); Nothing when it is not there.
    ''' </summary>
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object
        Dim pTreeShape As Object = Nothing
        If pChildShapes Is Nothing Then Return Nothing
        Dim ll As Long
        For ll = 1 To pChildShapes.Count
            If pChildShapes.Item(ll).InstanceShape Is pShape Then
                pTreeShape = pChildShapes.Item(ll)
                Exit For
            ElseIf pChildShapes.Item(ll).InstanceShape.Type = 1 Or pChildShapes.Item(ll).InstanceShape.Type = 3 Then
                pTreeShape = XFormShapeToTreeShape(pChildShapes.Item(ll).ChildShapes, pShape)
                If pTreeShape IsNot Nothing Then Exit For
            End If
        Next ll
        Return pTreeShape
    End Function

    Public Function GetSizeBoxWidth(ByVal objIShape As Object) As Double
        Return objIShape.Components(EyeShapeComponentTypes.eShpCompSizebox).Item(1).Variable(EyeSizeboxComponentVariables.eSboxCompVarWidth).Value
    End Function

    Public Function GetSizeBoxHeight(ByVal objIShape As Object) As Double
        Return objIShape.Components(EyeShapeComponentTypes.eShpCompSizebox).Item(1).Variable(EyeSizeboxComponentVariables.eSboxCompVarHeight).Value
    End Function

    ''' <summary>
    ''' The arc height over the chord length for an arc of radius dRadius between the two points:
    ''' radius 1 and chord 1 give 1 - sqrt(0.75) = 0.134, a half circle 0.5.
    ''' </summary>
    Public Function calcEllipticalRatioUsingRadius(ByVal dX0 As Double, ByVal dY0 As Double, ByVal dX1 As Double, ByVal dY1 As Double, ByVal dRadius As Double) As Double
        Dim dLen As Double = Math.Sqrt((dX1 - dX0) ^ 2.0 + (dY1 - dY0) ^ 2.0)
        Return (dRadius - Math.Sqrt(dRadius ^ 2.0 - (dLen / 2.0) ^ 2.0)) / dLen
    End Function

End Module
