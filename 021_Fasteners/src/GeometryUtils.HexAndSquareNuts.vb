' Builds threaded nut solids inside an IronCAD part passed as parent. Each routine adds one
' extrude shape named Body to the part's history. It sketches an outline and a centred bore
' circle, switches off the extrude's edit handles, applies a thread surface finish scaled from the
' bore and thickness, and then updates the shape. The two hexagon routines share the same profile
' construction and then pass the finished body to ReshapeEsagonale; the first can also reshape the
' bottom face. The square routine ends after its update. All sketch geometry is centred on the
' origin.
Imports IronCAD = IronCADCOMInterop

Partial Friend Module GeometryUtils

    ''' <param name="dblD">Diagonale maggiore</param>
    ''' <param name="dblForo">Diametro del foro</param>
    ''' <param name="dblH">Spessore del Dado</param>
    ''' <param name="dblPasso">Passo della filettatura</param>
    Public Sub CreaDadoEsagonale(ByVal parent As Object, ByVal dblD As Double, ByVal dblForo As Double, ByVal dblH As Double, ByVal dblPasso As Double, ByVal bCreateBottomReshape As Boolean)

        'Diagonale piccola
        Dim dblDiagPiccola As Double = dblD / 2 / Math.Cos(30.0# * Math.PI / 180.0#)

        ' Takes the first history component of the part, and the new shape is added to it, so
        ' parent must already have a history component.
        Dim tiHistory As Object = parent.Components(IronCAD.EyeShapeComponentTypes.triHistory).Item(1)

        'BODY
        Dim tiExtrudeBase As Object = tiHistory.Shapes(IronCAD.EyeShapeTypes.triExtrudeShape).Add()
        ' The new extrude's size box is set from dblD/2, dblD/2 and dblH, and then the shape and
        ' its anchor are both placed at the origin.
        Utils.InitializeSizebox(tiExtrudeBase, dblD / 2, dblD / 2, dblH)
        Utils.SetShapePosition(tiExtrudeBase, 0, 0, 0)
        Utils.SetShapeAnchorPosition(tiExtrudeBase, 0, 0, 0)
        tiExtrudeBase.Name = "Body"

        Dim tiProfBase As Object = tiExtrudeBase.Components(IronCAD.EyeShapeComponentTypes.triProfile).Item(1)
        Dim tiSketchBase As Object = tiProfBase.Profile
        Utils.SetShapePosition(tiSketchBase, 0, 0, 0)
        ' Each Add() on the path collection starts a separate closed loop in the extrude's profile
        ' sketch.
        Dim tiPathBase As Object = tiSketchBase.Components(IronCAD.EyeShapeComponentTypes.triPath).Add()

        '' Esagono
        tiPathBase.SetStartPoint(dblD / 2, dblDiagPiccola / 2)
        ' The vertical edges lie at x = ±dblD/2, so dblD is the distance across flats and
        ' dblDiagPiccola = (dblD/2)/cos 30° is the vertex radius. For dblD = 10 it is 5.774, which
        ' gives vertices (±5, ±2.887) and (0, ±5.774), each side 5.774 long. The last point
        ' returns to the start and closes the loop.
        tiPathBase.AddLineTo(0, dblDiagPiccola)
        tiPathBase.AddLineTo(-dblD / 2, dblDiagPiccola / 2)
        tiPathBase.AddLineTo(-dblD / 2, -dblDiagPiccola / 2)
        tiPathBase.AddLineTo(0, -dblDiagPiccola)
        tiPathBase.AddLineTo(dblD / 2, -dblDiagPiccola / 2)
        tiPathBase.AddLineTo(dblD / 2, dblDiagPiccola / 2)

        '' Foro
        tiPathBase = tiSketchBase.Components(IronCAD.EyeShapeComponentTypes.triPath).Add()
        ' A second path in the same sketch holds the bore circle of radius dblForo/2, nested
        ' inside the hexagon.
        tiPathBase.SetStartPoint(0, 0)
        tiPathBase.AddEllipse(0, 0, dblForo / 2)

        Dim tiExtrude As Object = tiExtrudeBase.Components(IronCAD.EyeShapeComponentTypes.triSweep).Item(1)
        tiExtrude.Variable(IronCAD.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCAD.EyeActivatedEditHandles.triNoEditHandles

        '' Thread texture point
        Dim dblFinishX As Double = Utils.PageUnitsToCent(parent.page, dblForo / 4)
        ' X and Y get the same value. For dblForo = 10 and dblH = 8, the first
        ' three thread arguments are PageUnitsToCent of 2.5, 2.5 and 4.
        Dim dblFinishY As Double = dblFinishX
        ' The finish point's height is half the nut thickness, converted like X and Y.
        Dim dblFinishZ As Double = Utils.PageUnitsToCent(parent.page, dblH / 2)

        'Filettatura 
        Utils.ResetSurfaceFinish(parent)
        ' dblForo and dblPasso are passed as given, without the PageUnitsToCent conversion
        ' applied to the first three arguments.
        Utils.SetSurfaceFinishThread(tiExtrudeBase, dblFinishX, dblFinishY, dblFinishZ, dblForo, dblPasso)

        ' Update rebuilds the solid from the sketch and finish before the size box is recomputed
        ' from the result, and ReshapeEsagonale runs only after this rebuild.
        tiExtrudeBase.Update()
        tiExtrudeBase.ResetSizeBox()

        'Scalo l'esagono nella faccia inferiore (con raggio diagonale minore + 0.1/0.2 dovuto alla smussatura)
        If bCreateBottomReshape Then
            ' When bCreateBottomReshape is set, the bottom face at z = 0 is also reshaped, with
            ' True as the last argument; the top face at z = dblH is always reshaped, with False.
            ReshapeEsagonale(parent, dblD, 0, True)
        End If
        ReshapeEsagonale(parent, dblD, dblH, False)
    End Sub

    ''' <param name="dblD">Diagonale maggiore</param>
    ''' <param name="dblForo">Diametro del foro</param>
    ''' <param name="dblH">Spessore del Dado</param>
    ''' <param name="dblPasso">Passo della filettatura</param>
    Public Sub CreaDadoEsagonale1(ByVal parent As Object, ByVal dblD As Double, ByVal dblForo As Double, ByVal dblH As Double, ByVal dblPasso As Double)

        'Diagonale piccola
        Dim dblDiagPiccola As Double = dblD / 2 / Math.Cos(30.0# * Math.PI / 180.0#)

        ' The construction matches CreaDadoEsagonale, except that only the top face at dblH is
        ' reshaped and there is no bottom option.
        Dim tiHistory As Object = parent.Components(IronCAD.EyeShapeComponentTypes.triHistory).Item(1)

        'BODY
        Dim tiExtrudeBase As Object = tiHistory.Shapes(IronCAD.EyeShapeTypes.triExtrudeShape).Add()
        Utils.InitializeSizebox(tiExtrudeBase, dblD / 2, dblD / 2, dblH)
        Utils.SetShapePosition(tiExtrudeBase, 0, 0, 0)
        Utils.SetShapeAnchorPosition(tiExtrudeBase, 0, 0, 0)
        tiExtrudeBase.Name = "Body"

        Dim tiProfBase As Object = tiExtrudeBase.Components(IronCAD.EyeShapeComponentTypes.triProfile).Item(1)
        Dim tiSketchBase As Object = tiProfBase.Profile
        Utils.SetShapePosition(tiSketchBase, 0, 0, 0)
        Dim tiPathBase As Object = tiSketchBase.Components(IronCAD.EyeShapeComponentTypes.triPath).Add()

        '' Esagono

        tiPathBase.SetStartPoint(dblD / 2, dblDiagPiccola / 2)
        tiPathBase.AddLineTo(0, dblDiagPiccola)
        tiPathBase.AddLineTo(-dblD / 2, dblDiagPiccola / 2)
        tiPathBase.AddLineTo(-dblD / 2, -dblDiagPiccola / 2)
        tiPathBase.AddLineTo(0, -dblDiagPiccola)
        tiPathBase.AddLineTo(dblD / 2, -dblDiagPiccola / 2)
        tiPathBase.AddLineTo(dblD / 2, dblDiagPiccola / 2)


        '' Foro
        tiPathBase = tiSketchBase.Components(IronCAD.EyeShapeComponentTypes.triPath).Add()
        tiPathBase.SetStartPoint(0, 0)
        tiPathBase.AddEllipse(0, 0, dblForo / 2)

        Dim tiExtrude As Object = tiExtrudeBase.Components(IronCAD.EyeShapeComponentTypes.triSweep).Item(1)
        tiExtrude.Variable(IronCAD.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCAD.EyeActivatedEditHandles.triNoEditHandles

        '' Thread texture point
        Dim dblFinishX As Double = Utils.PageUnitsToCent(parent.page, dblForo / 4)
        Dim dblFinishY As Double = dblFinishX
        Dim dblFinishZ As Double = Utils.PageUnitsToCent(parent.page, dblH / 2)

        'Filettatura 
        Utils.ResetSurfaceFinish(parent)
        ' The parent's surface finish is reset before this call, in the same order as in
        ' CreaDadoEsagonale.
        Utils.SetSurfaceFinishThread(tiExtrudeBase, dblFinishX, dblFinishY, dblFinishZ, dblForo, dblPasso)

        tiExtrudeBase.Update()
        tiExtrudeBase.ResetSizeBox()

        ReshapeEsagonale(parent, dblD, dblH, False)


    End Sub

    ''' <summary>
    ''' The square nut is never reshaped.
    ''' </summary>
    Public Sub CreaDadoQuadroSottile(ByVal parent As Object, ByVal dblLato As Double, ByVal dblForo As Double, ByVal dblSpess As Double, ByVal dblPasso As Double)
        ' In the square variant, the body's size box uses dblLato/2 for both plan values and
        ' dblSpess as the third value.
        Dim tiHistory As Object = parent.Components(IronCAD.EyeShapeComponentTypes.triHistory).Item(1)

        'BODY
        Dim tiExtrudeBase As Object = tiHistory.Shapes(IronCAD.EyeShapeTypes.triExtrudeShape).Add()
        Utils.InitializeSizebox(tiExtrudeBase, dblLato / 2, dblLato / 2, dblSpess)
        Utils.SetShapePosition(tiExtrudeBase, 0, 0, 0)
        Utils.SetShapeAnchorPosition(tiExtrudeBase, 0, 0, 0)
        tiExtrudeBase.Name = "Body"

        Dim tiProfBase As Object = tiExtrudeBase.Components(IronCAD.EyeShapeComponentTypes.triProfile).Item(1)
        Dim tiSketchBase As Object = tiProfBase.Profile
        Utils.SetShapePosition(tiSketchBase, 0, 0, 0)
        Dim tiPathBase As Object = tiSketchBase.Components(IronCAD.EyeShapeComponentTypes.triPath).Add()

        '' Foro
        tiPathBase.SetStartPoint(0, 0)
        ' Here the bore circle is the first path and the square outline the second; only the loop
        ' order differs from the hexagon routines.
        tiPathBase.AddEllipse(0, 0, dblForo / 2)

        '' Quadro
        tiPathBase = tiSketchBase.Components(IronCAD.EyeShapeComponentTypes.triPath).Add()
        ' The corners lie at ±dblLato/2, so dblLato is the side length. For dblLato = 8, the
        ' square runs from (-4, 4) clockwise through (4, -4) and back to the start.
        tiPathBase.SetStartPoint(-dblLato / 2, dblLato / 2)
        tiPathBase.AddLineTo(dblLato / 2, dblLato / 2)
        tiPathBase.AddLineTo(dblLato / 2, -dblLato / 2)
        tiPathBase.AddLineTo(-dblLato / 2, -dblLato / 2)
        tiPathBase.AddLineTo(-dblLato / 2, dblLato / 2)

        Dim tiExtrude As Object = tiExtrudeBase.Components(IronCAD.EyeShapeComponentTypes.triSweep).Item(1)
        tiExtrude.Variable(IronCAD.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCAD.EyeActivatedEditHandles.triNoEditHandles

        '' Thread texture point
        Dim dblFinishX As Double = Utils.PageUnitsToCent(parent.page, dblForo / 4)
        Dim dblFinishY As Double = dblFinishX
        ' The finish depth is half the thickness, so dblSpess = 4 gives PageUnitsToCent of 2.
        Dim dblFinishZ As Double = Utils.PageUnitsToCent(parent.page, dblSpess / 2)

        'Filettatura 
        Utils.ResetSurfaceFinish(parent)
        Utils.SetSurfaceFinishThread(tiExtrudeBase, dblFinishX, dblFinishY, dblFinishZ, dblForo, dblPasso)

        tiExtrudeBase.Update()
        ' ResetSizeBox comes after Update so the box matches the rebuilt square body.
        tiExtrudeBase.ResetSizeBox()
    End Sub


End Module
