''' <summary>A shape's anchor position, which 003 (and the parts linking its Utils) link.</summary>
Partial Module Utils
    ''' <summary>
    ''' Reads the same X, Y and Z variable indices as GetShapePosition, but from the component of
    ''' type 5 instead of ePositionAndAnchorComponent.
    ''' </summary>
    Public Sub GetShapeAnchorPosition(ByVal shape As Object, ByRef X As Double, ByRef y As Double, ByRef z As Double)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(CType(5, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)


        'leggo i valori

        X = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Value
        y = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).Value
        z = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).Value

    End Sub
End Module
