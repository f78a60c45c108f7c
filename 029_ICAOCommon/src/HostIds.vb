''' <summary>
''' The components and variables of IronCAD's automation shapes this library reads and writes
''' (ids of IronCADCOMInterop's EyeShapeComponentTypes, EyePositionAndAnchorComponentVariables and
''' EyeSizeboxComponentVariables).
''' </summary>
Friend Module HostIds

    Friend Const PositionComponentType As Integer = 1
    Friend Const AnchorComponentType As Integer = 2
    Friend Const HistoryComponentType As Integer = 3
    Friend Const SizeboxComponentType As Integer = 4
    Friend Const LookComponentType As Integer = 5

    Friend Const PosX As Integer = 1
    Friend Const PosY As Integer = 2
    Friend Const PosZ As Integer = 3
    Friend Const RotX As Integer = 4
    Friend Const RotY As Integer = 5
    Friend Const RotZ As Integer = 6
    Friend Const RotAngle As Integer = 7
    Friend Const Mirror As Integer = 8

    Friend Const BoxLength As Integer = 1
    Friend Const BoxWidth As Integer = 2
    Friend Const BoxHeight As Integer = 3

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
