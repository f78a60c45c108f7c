' Builds three variants of a solid in an IronCAD scene, each drawn as one closed profile of
' straight segments and arcs. The profile's first coordinate runs from the inner radius dblDInt/2
' to the outer radius dblDExt/2, and its second runs from 0 to the thickness dblSpess. Each sub
' follows the same order: add a sketcher shape to the parent's first solid component, size and
' place it, draw the profile on a new line component, set the sketch item's reference, then call
' Update and ResetSizeBox. The subs differ only in step sizes and profile path, and they share no
' state.
Imports IronCADCOMInterop

Module GeometryUtils
    ''' <summary>
    ''' Draws a profile with equal-offset chamfers of size dblSmusso on both outer corners, plus a
    ''' slot between dblDInt/2 + x_passo_fondo and dblDInt/2 + 2*x_passo_fondo that is open at z =
    ''' dblSpess and floored at dblSpess/3. For the outer edge to run downward, dblSmusso must stay
    ''' below dblSpess/2.
    ''' </summary>
    Public Sub CreateAnello1(ByVal parent As Object, ByVal dblDInt As Double, ByVal dblDExt As Double, ByVal dblSpess As Double, ByVal dblSmusso As Double, ByVal iDirection As Integer)
        Dim BodyWorld As Object
        Dim BodySolid As Object
        Dim BodyShape As Object
        Dim BodyProfile As Object
        Dim BodyLine As Object
        Dim BodySketchItem As Object
        Dim OffsetZ As Double
        ' Any iDirection other than 1 places the shape at Z = -dblSpess, so its thickness lies
        ' below the origin instead of above it.
        If iDirection = 1 Then OffsetZ = 0 Else OffsetZ = -dblSpess
        BodyWorld = parent.Components(EyeShapeComponentTypes.eSCTSolid).Item(1)
        BodyShape = BodyWorld.Shapes(EyeShapeTypes.eSolidSketcher).Add
        InitializeSizebox(BodyShape, dblDExt / 2, dblDExt / 2, dblSpess)
        SetShapePosition(BodyShape, 0, 0, OffsetZ)
        SetShapeAnchorPosition(BodyShape, 0, 0, 0)
        BodyShape.Name = "Body"
        BodySolid = BodyShape.Components(EyeShapeComponentTypes.eSCTProfile).Item(1)
        BodyProfile = BodySolid.Profile
        SetShapePosition(BodyProfile, 0, 0, 0)
        BodyLine = BodyProfile.Components(EyeShapeComponentTypes.eSCTLine).Add
        ' With dblDExt 60, dblDInt 30 and dblSpess 9, the values are: fondo (60-30)/2/3 = 5,
        ' anello2 ≈ 1.667, angolo1 0.9, inizio 6 and angolo2 (9-6)/3 = 1.
        Dim x_passo_fondo As Double = (dblDExt - dblDInt) / 2.0 / 3.0
        Dim x_passo_anello2 As Double = x_passo_fondo / 3.0
        Dim z_passo_angolo1 As Double = dblSpess / 10.0
        Dim z_inizio As Double = dblSpess / 3.0 * 2.0
        Dim z_passo_angolo2 As Double = (dblSpess - z_inizio) / 3.0

        'Profilo
        BodyLine.SetStartPoint(dblDExt / 2, dblSpess - dblSmusso)
        ' With the example values and dblSmusso 1, the path runs from (30,8) down to (30,1) and
        ' chamfers to (29,0). It then runs in along the bottom to x 16.667, rises to z 3.6, and
        ' notches in to x 15.556 before the inner edge climbs to (15,7.1).
        BodyLine.AddLineTo(dblDExt / 2, dblSmusso)
        BodyLine.AddLineTo(dblDExt / 2 - dblSmusso, 0)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_anello2, 0)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_anello2, z_inizio * 0.6)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_anello2 / 3, z_inizio * 0.6)
        BodyLine.AddLineTo(dblDInt / 2, dblSpess - z_passo_angolo1 - z_passo_angolo2)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_anello2, dblSpess - z_passo_angolo1)
        ' Continuing the example: across the top at z 8.1 to x 20, down the slot wall to z 8, arc
        ' to z 6, down to z 3, across the slot floor to x 25, up to z 9, and back through the top
        ' chamfer to the start point, closing the loop.
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, dblSpess - z_passo_angolo1)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, z_inizio + z_passo_angolo2 * 2)
        BodyLine.AddArcTo(dblDInt / 2 + x_passo_fondo, z_inizio, 0.5)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, dblSpess / 3.0)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo * 2.0, dblSpess / 3.0)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo * 2.0, dblSpess)
        BodyLine.AddLineTo(dblDExt / 2 - dblSmusso, dblSpess)
        BodyLine.AddLineTo(dblDExt / 2, dblSpess - dblSmusso)

        BodySketchItem = BodyShape.Components(EyeShapeComponentTypes.eSCTSketchItem).Item(1)
        ' The reference is set before Update, so the update runs with the bottom-front handle
        ' already in place.
        BodySketchItem.Variable(EyeSolidComponentVariables.eSolidComponentReference).value = EyeActivatedEditHandles.eAeeBottomFront
        BodyShape.Update()
        ' ResetSizeBox comes after Update, so the box follows the rebuilt solid rather than the
        ' dblDExt/2 by dblSpess values given at creation.
        BodyShape.ResetSizeBox()
    End Sub
    ''' <summary>
    ''' Uses the same frame, steps and upper path as CreateAnello1. Only the bottom and the lower
    ''' inner edge differ: two arcs and a slanted segment replace the rectangular notch.
    ''' </summary>
    Public Sub CreateAnello2(ByVal parent As Object, ByVal dblDInt As Double, ByVal dblDExt As Double, ByVal dblSpess As Double, ByVal dblSmusso As Double, ByVal iDirection As Integer)
        Dim BodyWorld As Object
        Dim BodySolid As Object
        Dim BodyShape As Object
        Dim BodyProfile As Object
        Dim BodyLine As Object
        Dim BodySketchItem As Object
        Dim OffsetZ As Double
        If iDirection = 1 Then OffsetZ = 0 Else OffsetZ = -dblSpess
        BodyWorld = parent.Components(EyeShapeComponentTypes.eSCTSolid).Item(1)
        BodyShape = BodyWorld.Shapes(EyeShapeTypes.eSolidSketcher).Add
        InitializeSizebox(BodyShape, dblDExt / 2, dblDExt / 2, dblSpess)
        SetShapePosition(BodyShape, 0, 0, OffsetZ)
        SetShapeAnchorPosition(BodyShape, 0, 0, 0)
        BodyShape.Name = "Body"
        BodySolid = BodyShape.Components(EyeShapeComponentTypes.eSCTProfile).Item(1)
        BodyProfile = BodySolid.Profile
        SetShapePosition(BodyProfile, 0, 0, 0)
        BodyLine = BodyProfile.Components(EyeShapeComponentTypes.eSCTLine).Add
        Dim x_passo_fondo As Double = (dblDExt - dblDInt) / 2.0 / 3.0
        Dim x_passo_anello2 As Double = x_passo_fondo / 3.0
        Dim z_passo_angolo1 As Double = dblSpess / 10.0
        Dim z_inizio As Double = dblSpess / 3.0 * 2.0
        Dim z_passo_angolo2 As Double = (dblSpess - z_inizio) / 3.0

        'Profilo
        BodyLine.SetStartPoint(dblDExt / 2, dblSpess - dblSmusso)
        BodyLine.AddLineTo(dblDExt / 2, dblSmusso)
        BodyLine.AddLineTo(dblDExt / 2 - dblSmusso, 0)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, 0)
        ' With the example values, the bottom runs from (29,0) to x 20, arcs to x 18.333, and
        ' continues to x 16.667. It then slants to (15,0.833) and arcs to (15.556,4.8) before the
        ' inner edge rises to (15,7.1).
        BodyLine.AddArcTo(dblDInt / 2 + x_passo_anello2 * 2, 0, -0.25)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_anello2, 0)
        BodyLine.AddLineTo(dblDInt / 2, x_passo_anello2 / 2)
        BodyLine.AddArcTo(dblDInt / 2 + x_passo_anello2 / 3, z_inizio * 0.8, -0.4)
        BodyLine.AddLineTo(dblDInt / 2, dblSpess - z_passo_angolo1 - z_passo_angolo2)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_anello2, dblSpess - z_passo_angolo1)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, dblSpess - z_passo_angolo1)
        ' From here on the path matches CreateAnello1: the slot wall with its arc, the floor at
        ' dblSpess/3, and the top chamfer back to the start.
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, z_inizio + z_passo_angolo2 * 2)
        BodyLine.AddArcTo(dblDInt / 2 + x_passo_fondo, z_inizio, 0.5)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, dblSpess / 3.0)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo * 2.0, dblSpess / 3.0)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo * 2.0, dblSpess)
        BodyLine.AddLineTo(dblDExt / 2 - dblSmusso, dblSpess)
        BodyLine.AddLineTo(dblDExt / 2, dblSpess - dblSmusso)

        BodySketchItem = BodyShape.Components(EyeShapeComponentTypes.eSCTSketchItem).Item(1)
        BodySketchItem.Variable(EyeSolidComponentVariables.eSolidComponentReference).value = EyeActivatedEditHandles.eAeeBottomFront
        BodyShape.Update()
        BodyShape.ResetSizeBox()
    End Sub
    ''' <summary>
    ''' Splits the radial width into quarters instead of thirds and draws no chamfers. The inner lip
    ''' is solid, and the rest of the profile is a thin shell of thickness z_sbalzo_finale around a
    ''' pocket.
    ''' </summary>
    Public Sub CreateAnello3(ByVal parent As Object, ByVal dblDInt As Double, ByVal dblDExt As Double, ByVal dblSpess As Double, ByVal dblSmusso As Double, ByVal iDirection As Integer)
        Dim BodyWorld As Object
        Dim BodySolid As Object
        Dim BodyShape As Object
        Dim BodyProfile As Object
        Dim BodyLine As Object
        Dim BodySketchItem As Object
        Dim OffsetZ As Double
        If iDirection = 1 Then OffsetZ = 0 Else OffsetZ = -dblSpess
        BodyWorld = parent.Components(EyeShapeComponentTypes.eSCTSolid).Item(1)
        BodyShape = BodyWorld.Shapes(EyeShapeTypes.eSolidSketcher).Add
        InitializeSizebox(BodyShape, dblDExt / 2, dblDExt / 2, dblSpess)

        SetShapePosition(BodyShape, 0, 0, OffsetZ)
        SetShapeAnchorPosition(BodyShape, 0, 0, 0)
        BodyShape.Name = "Body"
        BodySolid = BodyShape.Components(EyeShapeComponentTypes.eSCTProfile).Item(1)
        BodyProfile = BodySolid.Profile
        SetShapePosition(BodyProfile, 0, 0, 0)
        BodyLine = BodyProfile.Components(EyeShapeComponentTypes.eSCTLine).Add
        ' With the example values, x_passo_fondo is 30/2/4 = 3.75 and z_passo_angolo1 is 9/6 =
        ' 1.5.
        Dim x_passo_fondo As Double = (dblDExt - dblDInt) / 2.0 / 4.0
        Dim x_passo_anello2 As Double = x_passo_fondo / 3.0
        Dim z_passo_angolo1 As Double = dblSpess / 6.0
        Dim z_inizio As Double = dblSpess / 3.0 * 2.0
        Dim z_passo_angolo2 As Double = (dblSpess - z_inizio) / 3.0
        ' This is an absolute 0.6 mm in page units, not scaled with size. The pocket stays open
        ' only while dblSpess > 1.2 mm and dblDExt/2 - 0.6 mm > dblDInt/2 + x_passo_fondo.
        Dim z_sbalzo_finale As Double = ConvertToSceneUnit(parent.page, 0.6, UnitUtils.ICUnit.eIMillimeter)
        'Profilo
        BodyLine.SetStartPoint(dblDExt / 2, dblSpess)
        BodyLine.AddLineTo(dblDExt / 2, 0)
        ' The path starts at (30,9), drops to (30,0), runs in to x 18.75, slants to the inner edge
        ' at (15,6), and goes back out to (18.75,7.5).
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, 0)
        BodyLine.AddLineTo(dblDInt / 2, z_inizio)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, dblSpess - z_passo_angolo1)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, dblSpess - z_passo_angolo1 * 2)
        ' The wall at x 18.75 drops from z 7.5 to 6, arcs down to z 3, and continues straight to z
        ' 1.5. The arc therefore spans from two thirds down to one third of the thickness.
        BodyLine.AddArcTo(dblDInt / 2 + x_passo_fondo, dblSpess - z_passo_angolo1 * 4, 0.5)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, dblSpess - z_passo_angolo1 * 5)
        BodyLine.AddLineTo(dblDInt / 2 + x_passo_fondo, z_sbalzo_finale)
        ' With a millimetre scene the shell inset is 0.6. The path goes down to z 0.6, across to x
        ' 29.4, up to z 8.4, and back in to x 15, then rises to the top at 9 and closes at (30,9).
        BodyLine.AddLineTo(dblDExt / 2 - z_sbalzo_finale, z_sbalzo_finale)
        BodyLine.AddLineTo(dblDExt / 2 - z_sbalzo_finale, dblSpess - z_sbalzo_finale)
        BodyLine.AddLineTo(dblDInt / 2, dblSpess - z_sbalzo_finale)
        BodyLine.AddLineTo(dblDInt / 2, dblSpess)
        BodyLine.AddLineTo(dblDExt / 2, dblSpess)

        BodySketchItem = BodyShape.Components(EyeShapeComponentTypes.eSCTSketchItem).Item(1)
        ' This uses the same finishing order as the other subs: the reference is set, then the
        ' shape is updated, then its size box is reset to the rebuilt solid.
        BodySketchItem.Variable(EyeSolidComponentVariables.eSolidComponentReference).value = EyeActivatedEditHandles.eAeeBottomFront
        BodyShape.Update()
        BodyShape.ResetSizeBox()
    End Sub
End Module
