Imports IronCADCOMInterop

''' <summary>
''' The components and variables of IronCAD's automation shapes this library reads and writes.
''' </summary>
Friend Module HostIds

    ''' <summary>
    ''' Component type ids; each one indexes a shape's Components collection in the helpers below.
    ''' </summary>
    Friend Const PositionComponentType As Integer = EyeShapeComponentTypes.eyePositionComponent
    Friend Const AnchorComponentType As Integer = EyeShapeComponentTypes.eyeAnchorComponent
    Friend Const HistoryComponentType As Integer = EyeShapeComponentTypes.triHistory
    Friend Const SizeboxComponentType As Integer = EyeShapeComponentTypes.eyeSizeboxComponent
    Friend Const LookComponentType As Integer = EyeShapeComponentTypes.eyeLookComponent

    ''' <summary>
    ''' Variable ids of a position or anchor component; ComponentMatrix reads the axis, angle and
    ''' point through them.
    ''' </summary>
    Friend Const PosX As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition
    Friend Const PosY As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition
    Friend Const PosZ As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition
    Friend Const RotX As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXRotAxisNormal
    Friend Const RotY As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYRotAxisNormal
    Friend Const RotZ As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZRotAxisNormal
    Friend Const RotAngle As Integer = EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentRotationAngle
    Friend Const Mirror As Integer = EyePositionAndAnchorComponentVariables.EPOSANCHVAR_MIRROR

    ''' <summary>
    ''' Variable ids of the sizebox component's three extents.
    ''' </summary>
    Friend Const BoxLength As Integer = EyeSizeboxComponentVariables.eSizeboxComponentLength
    Friend Const BoxWidth As Integer = EyeSizeboxComponentVariables.eSizeboxComponentWidth
    Friend Const BoxHeight As Integer = EyeSizeboxComponentVariables.eSizeboxComponentHeight

    Friend Function PositionComponent(ByVal objShape As Object) As Object
        ' This is a late-bound call that takes item 1, the first component of that type in the
        ' shape's collection.
        Return objShape.Components(PositionComponentType).Item(1)
    End Function

    Friend Function AnchorComponent(ByVal objShape As Object) As Object
        Return objShape.Components(AnchorComponentType).Item(1)
    End Function

    Friend Function SizeboxComponent(ByVal objShape As Object) As Object
        Return objShape.Components(SizeboxComponentType).Item(1)
    End Function

    ''' <summary>
    ''' The matrix of a position or anchor component: its rotation (an axis and an angle in degrees;
    ''' a missing axis is Z), then its point.
    ''' </summary>
    Friend Function ComponentMatrix(ByVal objComp As Object) As ICMatrix4d
        Dim m As New ICMatrix4d
        Dim v As New ICVector4d
        ' A missing axis reads as (0, 0, 1) and a missing angle as 0, so a component without
        ' rotation variables gives no turn; RotationRows also treats an axis that is set to all
        ' zeros as Z.
        v.SetPosition(ValueOf(objComp, RotX, 0), ValueOf(objComp, RotY, 0), ValueOf(objComp, RotZ, 1))
        m.SetRotationAboutArbitraryAxis(v, ValueOf(objComp, RotAngle, 0))
        ' SetRotationAboutArbitraryAxis writes only rows 0 to 2 and SetTranslation only row 3, so
        ' neither step overwrites the other; for example, 90 degrees about Z with point (5, 0, 0)
        ' maps (1, 0, 0) to (5, 1, 0).
        m.SetTranslation(ValueOf(objComp, PosX, 0), ValueOf(objComp, PosY, 0), ValueOf(objComp, PosZ, 0))
        Return m
    End Function

    ''' <summary>A variable's value as a number; dDefault when it has none.</summary>
    Friend Function ValueOf(ByVal objComp As Object, ByVal lId As Integer, ByVal dDefault As Double) As Double
        Dim v As Object = objComp.Variable(lId).Value
        ' Nothing or a non-numeric value, such as text, gives dDefault; a numeric string passes
        ' IsNumeric and CDbl converts it.
        If v Is Nothing OrElse Not IsNumeric(v) Then Return dDefault
        Return CDbl(v)
    End Function

End Module
