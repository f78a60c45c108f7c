Partial Module ParamUtils

    ''' <summary>True when the shape or its children hold parameters.</summary>
    Public Function AreThereParameters(ByVal pShape As Object) As Boolean
        Return GetParamsInShape(pShape, New ArrayList, True) > 0
    End Function

End Module
