' Part of the IronCAD stand-in (see Program.vb): the component types and variable ids that the host
' itself interprets (position, anchor, sizebox, the behaviour an add-in binds), and the names the
' scene file writes for them. Every other component and variable is kept as the add-ins set it.
Public Module Ids

    ' Component types (values of IronCADCOMInterop.EyeShapeComponentTypes).
    Public CompPosition As Integer = 4
    Public CompAnchor As Integer = 5
    Public CompSizebox As Integer = 6
    Public CompAddOn As Integer = 7
    Public CompBehavior As Integer = 8

    ' Variables of the position and anchor components (EyePositionAndAnchorComponentVariables).
    Public VarPosX As Integer = 0
    Public VarPosY As Integer = 1
    Public VarPosZ As Integer = 2
    Public VarRotX As Integer = 3
    Public VarRotY As Integer = 4
    Public VarRotZ As Integer = 5
    Public VarRotAngle As Integer = 6
    ' Variables of the sizebox component (EyeSizeboxComponentVariables).
    Public VarLength As Integer = 0
    Public VarWidth As Integer = 1
    Public VarHeight As Integer = 2
    ' Variable of the add-on component that names the add-in class (EyeAddOnComponentVariables).
    Public VarClassID As Integer = 0

    ''' <summary>Names the scene file uses for the component types above.</summary>
    Public Function ComponentNames() As Dictionary(Of String, Integer)
        Return New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
            {"position", CompPosition}, {"anchor", CompAnchor}, {"sizebox", CompSizebox},
            {"addon", CompAddOn}, {"behavior", CompBehavior}}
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
    Public GeometryTypes As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
        {"line", 1}, {"circle", 2}, {"arc", 3}, {"plane", 4}, {"cylinder", 5}, {"cone", 6}, {"sphere", 7}}

    Public Function GeometryTypeOf(name As String) As Integer
        Dim t As Integer
        If name IsNot Nothing AndAlso GeometryTypes.TryGetValue(name, t) Then Return t
        Return 0
    End Function

    ' Selection actions that add to the selection (EyeSelectActionType); the others replace it.
    Public SelectAddActions As New HashSet(Of Integer) From {1}

    ' Shape types (EyeShapeTypes) of each kind of element; a shape made with another type is a "shape".
    Public ShapeTypes As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
        {"scene", 0}, {"assembly", 1}, {"part", 2}, {"sheetmetal", 2}, {"facet", 2}, {"wire", 2},
        {"shape", 3}, {"feature", 3}, {"profile", 4}, {"pattern", 3}}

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
