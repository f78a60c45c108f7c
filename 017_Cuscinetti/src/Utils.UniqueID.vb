Imports IronCADCOMInterop

''' <summary>
''' The unique id of a component kept in its custom data (external variables), as 017, 003, 010, 016
''' and 026 write it (linked by those four). 021's fasteners keep theirs in their variable component and read
''' it with their own GetUniqueIDOfComponent.
''' </summary>
Partial Module Utils
    Public Function GetUniqueIDOfComponent(ByVal objShape As Object) As Long
        Dim lComponentID As Long = -1
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
            Dim objCustomData As Object = objShape.Components(EyeShapeComponentTypes.eExternalVariables).Item(1)
            ' The ID comes from the name slot at index 2 and must convert to Long. -1 means the
            ' shape has no custom data.
            lComponentID = CLng(objCustomData.Variable(EyeVariableComponentVariables.eVariableName, 2).Value)
        Else
            ' Non ci sono Custom Data....
        End If
        Return lComponentID
    End Function
End Module
