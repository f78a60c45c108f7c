Imports IronCADCOMInterop

Partial Module DataUtils

    ''' <summary>
    ''' The library INI file a catalogue component names (relative to its standard's folder): text 2 of
    ''' the shape's comment component, beside "MelneTo" in text 1 (the slots IsTubeElement reads).
    ''' </summary>
    Public Function GetDataFile(ByVal objShape As Object) As String
        Try
            If objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Count > 0 Then
                Return CStr(objShape.Components(EyeShapeComponentTypes.eyeCommentComponent).Item(1).Variable(EyeVariableComponentVariables.eyeVariableStringName, 2).Value)
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

End Module
