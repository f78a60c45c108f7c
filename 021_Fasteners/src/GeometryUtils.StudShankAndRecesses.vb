' Builds solid features on an IronCAD part through its COM interface: a revolved stud shank with
' thread surface finishes, and three recesses (hexagonal, rectangular slot, conical) cut into a
' head. Each routine takes the parent's first history component, adds a turn or extrude shape to
' it, sizes and places it with the Utils helpers, draws a closed profile path, then sets the sweep
' options and calls Update followed by ResetSizeBox. The recess routines set the sweep to subtract
' so the new shape removes material from the parent, while the shank shape is returned to the
' caller.
Imports ICAOCommon
Imports System.Math
Imports Infragistics.Win.UltraWinListView
Imports Microsoft.Win32
Imports IronCADCOMInterop
Imports System.IO

Partial Module GeometryUtils

    'creazione GAMBO PRIGIONIERE
    Public Function CreaGamboPrigioniere(ByVal parent As Object, ByVal dblDiam As Double, ByVal dblLung As Double, ByVal dblLGambo As Double, ByVal dblLRadice As Double, ByVal dblHCalotta As Double, ByVal dblPasso As Double) As Object

        Dim Turning As Object, Turngamb As Object, Tripro1 As Object, profile As Object, Therrad As Object
        Dim Trisize As Object, dblFinishZ As Double, dblFinishX As Double
        Dim dblRatio As Double, dblFinishY As Double, dblLung2 As Double, dblR As Double

        ' Total length of the turned body, the stud length plus the root length; the size box and
        ' the end of the profile both use it.
        dblLung2 = dblLung + dblLRadice
        ' Middle length, chosen so that dblLRadice + dblR equals dblLung2 - dblLGambo, which makes
        ' the last straight segment before the cap exactly dblLGambo long.
        dblR = dblLung - dblLGambo

        ' Ratio handed to AddArcTo for the end cap, derived from the cap height and the radius.
        dblRatio = Utils.GetEllipticalRatio(dblHCalotta, dblDiam / 2)
        Turning = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        Turngamb = Turning.Shapes(EyeShapeTypes.triTurnShape).Add
        Utils.InitializeSizebox(Turngamb, dblDiam, dblDiam, dblLung2)
        Utils.SetShapeAnchorPosition(Turngamb, dblDiam / 2, dblDiam / 2, 0)
        Utils.SetShapePosition(Turngamb, 0, 0, 0)
        Turngamb.Name = "Body"

        'REVOLVE
        Tripro1 = Turngamb.Components(EyeShapeComponentTypes.triProfile).Item(1)
        profile = Tripro1.Profile
        Utils.SetShapePosition(profile, dblDiam / 2, dblDiam / 2, 0)

        ' Profile is drawn right of the axis with Y running down the shank, then revolved: a
        ' chamfer of half the pitch, a slight taper to 0.9995 of the radius at -dblLRadice, that
        ' radius down to -(dblLung2 - dblLGambo), full radius again at the cap start, then an
        ' elliptical arc to the axis, closed back to the origin. E.g. diam 10, passo 1.5, lung 30,
        ' lGambo 12, lRadice 15, hCalotta 1 give lung2 45, dblR 18 and points (0,0), (4.25,0),
        ' (5,-0.75), (4.9975,-15), (4.9975,-33), (5,-44), arc to (0,-45).
        With profile.Components(EyeShapeComponentTypes.triPath).Add()
            .SetStartPoint(0, 0)
            .AddLineTo((dblDiam - dblPasso) / 2, 0)
            .AddLineTo(dblDiam / 2, -dblPasso / 2)
            .AddLineTo(dblDiam / 2 * 0.9995, -dblLRadice)
            .AddLineTo(dblDiam / 2 * 0.9995, -(dblLRadice + dblR))
            .AddLineTo(dblDiam / 2, -(dblLung2 - dblHCalotta))
            .AddArcTo(0, -dblLung2, dblRatio)
            .AddLineTo(0, 0)
        End With

        'Dist filett, profo su linea, punto inizio filetto
        dblFinishX = 0
        dblFinishY = 0
        ' First thread finish sits at the middle of the root segment, -dblLRadice/2 (-7.5 in the
        ' example), converted from page units for the parent's page.
        dblFinishZ = Utils.PageUnitsToCent(parent.page, -dblLRadice / 2)
        ' The parent's finish is reset before each SetSurfaceFinishThread call, so the reset is
        ' repeated for the second thread.
        Utils.ResetSurfaceFinish(parent)
        Utils.SetSurfaceFinishThread(Turngamb, dblFinishX, dblFinishY, dblFinishZ, dblDiam, dblPasso)

        dblFinishX = 0
        dblFinishY = 0
        ' Second thread at the middle of the end segment of length dblLGambo: -45 + 6 = -39 in the
        ' example.
        dblFinishZ = Utils.PageUnitsToCent(parent.page, -dblLung2 + dblLGambo / 2)
        Utils.ResetSurfaceFinish(parent)
        Utils.SetSurfaceFinishThread(Turngamb, dblFinishX, dblFinishY, dblFinishZ, dblDiam, dblPasso)

        Therrad = Turngamb.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' Sweep edit handles are turned off while the size box height handles are shown; Update
        ' then ResetSizeBox follow in that order, as in every routine here.
        Therrad.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        Trisize = Turngamb.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
        Trisize.Variable(EyeSizeboxComponentVariables.triHideHeightHandles).Value = 0
        Trisize.Variable(EyeSizeboxComponentVariables.triDisplayType).Value = EyeSizeboxDisplayTypes.triHandles
        Turngamb.Update()
        Turngamb.ResetSizeBox()

        Return Turngamb

    End Function

    Public Sub CreaRecessEsagonale(ByVal parent As Object, ByVal dblAltTesta As Double, ByVal dblDiam As Double, ByVal dblProfRecess As Double)
        Dim dblLung As Double, History As Object, Path As Object, Profile As Object, ExtrudeSh As Object, SizeBox As Object
        Dim dblRatio As Double, Extrude As Object

        ' Centre-to-corner distance of a hexagon whose width across flats is dblDiam: diam 6 gives
        ' 3 / cos 30° ≈ 3.464, which puts the corners (±dblLung/2, ±dblDiam/2) exactly on the
        ' flats.
        dblLung = dblDiam / 2 / Cos(PI / 6)

        History = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        ExtrudeSh = History.Shapes(EyeShapeTypes.triExtrudeShape).Add
        ' Height is negative dblProfRecess, measured from the shape placed at z = dblAltTesta.
        Utils.InitializeSizebox(ExtrudeSh, dblDiam / 2, dblDiam / 2, -dblProfRecess)
        Utils.SetShapePosition(ExtrudeSh, 0, 0, dblAltTesta)
        Utils.SetShapeAnchorPosition(ExtrudeSh, 0, 0, 0)
        ExtrudeSh.Name = "Recess"

        Profile = ExtrudeSh.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim TriProfi As Object
        TriProfi = Profile.Profile
        Utils.SetShapePosition(TriProfi, 0, 0, 0)

        Path = TriProfi.Components(EyeShapeComponentTypes.triPath).Add

        ' Six corners in turn, ending on the start point to close the hexagon.
        With Path
            .SetStartPoint(dblLung, 0)
            .AddLineTo(dblLung / 2, dblDiam / 2)
            .AddLineTo(-dblLung / 2, dblDiam / 2)
            .AddLineTo(-dblLung, 0)
            .AddLineTo(-dblLung / 2, -dblDiam / 2)
            .AddLineTo(dblLung / 2, -dblDiam / 2)
            .AddLineTo(dblLung, 0)
        End With

        Extrude = ExtrudeSh.Components(EyeShapeComponentTypes.triSweep).Item(1)
        Extrude.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        ' Subtract makes the extrusion cut the hexagon out of the parent instead of adding
        ' material.
        Extrude.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract

        ExtrudeSh.Update()
        ExtrudeSh.ResetSizeBox()

    End Sub

    'CREA RECESS TESTE CHEAP
    Public Sub CreateRecessRettangolare(ByVal parent As Object, ByVal dblAltTesta As Double, ByVal dblLarg As Double, ByVal dblDiamTesta As Double, ByVal dblProfRecess As Double)

        Dim History As Object, Profile As Object, Path As Object, Extrude As Object
        History = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim TriExtr As Object, TriProfi As Object
        TriExtr = History.Shapes(EyeShapeTypes.triExtrudeShape).Add
        ' Size box of dblLarg by dblDiamTesta with negative height dblProfRecess, placed at z =
        ' dblAltTesta as in the hexagonal recess.
        Utils.InitializeSizebox(TriExtr, dblLarg, dblDiamTesta, -dblProfRecess)
        Utils.SetShapePosition(TriExtr, 0, 0, dblAltTesta)
        Utils.SetShapeAnchorPosition(TriExtr, 0, 0, 0)
        TriExtr.Name = "Recess"

        Profile = TriExtr.Components(EyeShapeComponentTypes.triProfile).Item(1)
        TriProfi = Profile.Profile
        Utils.SetShapePosition(TriProfi, 0, 0, 0)

        Path = TriProfi.Components(EyeShapeComponentTypes.triPath).Add

        ' Rectangle centred on the axis, dblDiamTesta long in X and dblLarg wide in Y, closed at
        ' the start corner; diam 8 and larg 1.2 give corners (±4, ±0.6).
        With Path
            .SetStartPoint(-dblDiamTesta / 2, dblLarg / 2)
            .AddLineTo(dblDiamTesta / 2, dblLarg / 2)
            .AddLineTo(dblDiamTesta / 2, -dblLarg / 2)
            .AddLineTo(-dblDiamTesta / 2, -dblLarg / 2)
            .AddLineTo(-dblDiamTesta / 2, dblLarg / 2)
        End With

        Extrude = TriExtr.Components(EyeShapeComponentTypes.triSweep).Item(1)
        Extrude.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        ' Subtract so the slot is cut out of the parent.
        Extrude.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract

        TriExtr.Update()
        TriExtr.ResetSizeBox()

    End Sub

    'CREA RECESS TESTE CONO
    Public Sub CreateRecessCono(ByVal parent As Object, ByVal dblAltTesta As Double, ByVal dblLarg As Double, ByVal dblProfRecess As Double)

        Dim History As Object, Profile As Object, Path As Object, TurnShape As Object, Turning As Object, oICPosition As ICPosition
        oICPosition = New ICPosition
        'Prof è la profondità della recess da sistemare con la geometria
        History = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        TurnShape = History.Shapes(EyeShapeTypes.triTurnShape).Add
        ' Height here is positive dblProfRecess, unlike the extruded recesses.
        Utils.InitializeSizebox(TurnShape, dblLarg, dblLarg, dblProfRecess)
        Utils.SetShapePosition(TurnShape, 0, 0, 0)
        'aveav dblprofrecess come Z e quindi la cam si  estendeva al di fuori.
        Utils.SetShapeAnchorPosition(TurnShape, 0, 0, dblAltTesta)
        TurnShape.Name = "Recess"

        Profile = TurnShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim TriProfi As Object
        TriProfi = Profile.Profile
        Utils.SetShapePosition(TriProfi, 0, 0, 0)
        Path = TriProfi.Components(EyeShapeComponentTypes.triPath).Add


        ' Right triangle with its base of dblLarg/2 on y 0 and apex on the axis at y
        ' dblProfRecess; revolved, it gives a cone of diameter dblLarg and depth dblProfRecess,
        ' e.g. larg 4 and prof 2 give base radius 2 and height 2.
        With Path
            .SetStartPoint(0, 0)
            .AddLineTo(dblLarg / 2, 0)
            .AddLineTo(0, dblProfRecess)
            .AddLineTo(0, 0)
        End With


        Turning = TurnShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        Turning.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        ' Subtract so the cone is cut out of the parent.
        Turning.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract

        TurnShape.Update()
        TurnShape.ResetSizeBox()

    End Sub

End Module
