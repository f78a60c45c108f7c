' Part of the IronCAD stand-in (see Program.vb): the component types and variable ids that the host
' itself interprets (position, anchor, sizebox, the behaviour an add-in binds), and the names the
' scene file writes for them. Every other component and variable is kept as the add-ins set it.
Imports IronCADCOMInterop

Public Module Ids

    ' Component types (values of IronCADCOMInterop.EyeShapeComponentTypes). The anchor is the
    ' component the add-ins reach as Components(5), with the position's variable ids.
    Public CompPosition As Integer = EyeShapeComponentTypes.ePositionAndAnchorComponent
    Public CompAnchor As Integer = EyeShapeComponentTypes.eAnchorPosition
    Public CompSizebox As Integer = EyeShapeComponentTypes.eSizeboxComponent
    Public CompAddOn As Integer = EyeShapeComponentTypes.eAddOn
    Public CompBehavior As Integer = EyeShapeComponentTypes.eBehavior
    ' The history (the shapes under a shape), which every shape has, as it has a position, an
    ' anchor and a sizebox: these are made when first asked for.
    Public CompHistory As Integer = EyeShapeComponentTypes.triHistory

    Public Function IsStandardComponent(t As Integer) As Boolean
        Return t = CompHistory OrElse t = CompPosition OrElse t = CompAnchor OrElse t = CompSizebox
    End Function

    ' Variables of the position and anchor components (EyePositionAndAnchorComponentVariables).
    Public VarPosX As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition
    Public VarPosY As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition
    Public VarPosZ As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition
    Public VarRotX As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal
    Public VarRotY As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal
    Public VarRotZ As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal
    Public VarRotAngle As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle
    ' Variables of the sizebox component (EyeSizeboxComponentVariables).
    Public VarLength As Integer = EyeSizeboxComponentVariables.eSizeboxComponentLength
    Public VarWidth As Integer = EyeSizeboxComponentVariables.eSizeboxComponentWidth
    Public VarHeight As Integer = EyeSizeboxComponentVariables.eSizeboxComponentHeight
    ''' <summary>Whether the variable is a length the host interprets (given in page units).</summary>
    Public Function IsLength(compType As Integer, id As Integer, index As Integer) As Boolean
        If index <> 0 Then Return False
        If compType = CompPosition OrElse compType = CompAnchor Then Return id = VarPosX OrElse id = VarPosY OrElse id = VarPosZ
        Return compType = CompSizebox AndAlso (id = VarLength OrElse id = VarWidth OrElse id = VarHeight)
    End Function
    ' Variable of the add-on component that names the add-in class (EyeAddOnComponentVariables).
    Public VarClassID As Integer = EyeAddOnComponentVariables.eClassID

    ''' <summary>Names the scene file uses for the component types above.</summary>
    Public Function ComponentNames() As Dictionary(Of String, Integer)
        Return New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
            {"position", CompPosition}, {"anchor", CompAnchor}, {"sizebox", CompSizebox},
            {"addon", CompAddOn}, {"behavior", CompBehavior}, {"history", CompHistory}}
    End Function

    ''' <summary>Names the scene file uses for the variables of a component type.</summary>
    Public Function VariableNames(compType As Integer) As Dictionary(Of String, Integer)
        Dim d As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        If compType = CompPosition OrElse compType = CompAnchor Then
            d("x") = VarPosX : d("y") = VarPosY : d("z") = VarPosZ
            d("axisX") = VarRotX : d("axisY") = VarRotY : d("axisZ") = VarRotZ : d("angle") = VarRotAngle
        ElseIf compType = CompSizebox Then
            d("length") = VarLength : d("width") = VarWidth : d("height") = VarHeight
        ElseIf compType = CompAddOn Then
            d("classId") = VarClassID
        End If
        Return d
    End Function

    ' Geometry of an edge or face hit (EyeGeometryTypes).
    ' (A plane and a sphere have no constant there: they take numbers of their own.)
    Public GeometryTypes As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
        {"line", EyeGeometryTypes.triCurveLine}, {"circle", EyeGeometryTypes.triCurveCircle}, {"arc", eyeGeometryTypes_Arc},
        {"cylinder", EyeGeometryTypes.triSurfaceCylinder}, {"cone", EyeGeometryTypes.triSurfaceCone}, {"plane", 3}, {"sphere", 7}}

    Public Function GeometryTypeOf(name As String) As Integer
        Dim t As Integer
        If name IsNot Nothing AndAlso GeometryTypes.TryGetValue(name, t) Then Return t
        Return 0
    End Function

    ' The parameter type of a length (EyeParameterTypes, as eZParamType's): the old API gives its value in page units.
    Public ParamLength As Integer = EyeParameterTypes.eyeLengthUnits

    ' Selection actions that add to the selection (EyeSelectActionType); the others replace it.
    Public SelectAddActions As New HashSet(Of Integer) From {EyeSelectActionType.eAddToSelection}

    ' Shape types (EyeShapeTypes) of each kind of element; a shape made with another type is a "shape".
    Public ShapeTypes As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
        {"scene", EyeShapeTypes.eyeShapeTypeUnknown}, {"assembly", EyeShapeTypes.eAssemblyShape}, {"part", EyeShapeTypes.ePartShape},
        {"sheetmetal", EyeShapeTypes.ePartShape}, {"facet", EyeShapeTypes.ePartShape}, {"wire", EyeShapeTypes.ePartShape},
        {"shape", EyeShapeTypes.eyeShape}, {"feature", EyeShapeTypes.eyeShape}, {"profile", EyeShapeTypes.eyeProfileShape}, {"pattern", EyeShapeTypes.eyeShape}}

    Public Function ShapeTypeOfKind(kind As String) As Integer
        Dim t As Integer
        If ShapeTypes.TryGetValue(kind, t) Then Return t
        Return ShapeTypes("shape")
    End Function

    Public Function KindOfShapeType(t As Integer) As String
        For Each k In {"assembly", "part", "profile"}
            If ShapeTypes(k) = t Then Return k
        Next
        Return "shape"
    End Function

End Module
