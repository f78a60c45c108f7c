Imports IronCADCOMInterop

''' <summary>
''' The components and variables of IronCAD's automation shapes this library reads and writes
''' (ids of IronCADCOMInterop's EyeShapeComponentTypes, EyePositionAndAnchorComponentVariables and
''' EyeSizeboxComponentVariables).
''' </summary>
Friend Module HostIds

    Friend Const PositionComponentType As Integer = EyeShapeComponentTypes.ePositionAndAnchorComponent
    Friend Const AnchorComponentType As Integer = EyeShapeComponentTypes.eAnchorPosition
    Friend Const HistoryComponentType As Integer = EyeShapeComponentTypes.triHistory
    Friend Const SizeboxComponentType As Integer = EyeShapeComponentTypes.eSizeboxComponent
    Friend Const LookComponentType As Integer = EyeShapeComponentTypes.eyeLookComponent

    Friend Const PosX As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition
    Friend Const PosY As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition
    Friend Const PosZ As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition
    Friend Const RotX As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal
    Friend Const RotY As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal
    Friend Const RotZ As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal
    Friend Const RotAngle As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle
    Friend Const Mirror As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentMirroredAboutPlane

    Friend Const BoxLength As Integer = EyeSizeboxComponentVariables.eSizeboxComponentLength
    Friend Const BoxWidth As Integer = EyeSizeboxComponentVariables.eSizeboxComponentWidth
    Friend Const BoxHeight As Integer = EyeSizeboxComponentVariables.eSizeboxComponentHeight

    Friend Function PositionComponent(ByVal objShape As Object) As Object
        Return objShape.Components(PositionComponentType).Item(1)
    End Function

    Friend Function AnchorComponent(ByVal objShape As Object) As Object
        Return objShape.Components(AnchorComponentType).Item(1)
    End Function

    Friend Function SizeboxComponent(ByVal objShape As Object) As Object
        Return objShape.Components(SizeboxComponentType).Item(1)
    End Function

    ''' <summary>The matrix of a position or anchor component: its rotation, then its point.</summary>
    Friend Function ComponentMatrix(ByVal objComp As Object) As ICMatrix4d
        Dim m As New ICMatrix4d
        Dim v As New ICVector4d
        v.SetPosition(objComp.Variable(RotX).Value, objComp.Variable(RotY).Value, objComp.Variable(RotZ).Value)
        m.SetRotationAboutArbitraryAxis(v, objComp.Variable(RotAngle).Value)
        m.SetTranslation(objComp.Variable(PosX).Value, objComp.Variable(PosY).Value, objComp.Variable(PosZ).Value)
        Return m
    End Function

End Module
