' Builds fastener head solids inside the first history component of a given part: a T head and a
' square head from extruded profiles, and a round head from a revolved profile. Each builder
' follows the same steps. It adds a shape to that history, then sizes and places it. It draws a
' closed outline on the shape's profile and turns off the sweep's edit handles. Finally it updates
' the shape and resets its size box. The square head then calls ReshapeTestaQuadra, which adds a
' second, subtracting revolved shape to the same history.
Imports ICADApp = IRONCAD.Interop.IApplication
Imports ICADBase = IRONCAD.Interop.IBase
Imports ICADPart = IRONCAD.Interop.IPart
Imports ICADParameters = IRONCAD.Interop.IParameters
Imports ICADParameter = IRONCAD.Interop.IParameter
Imports ICADVariable = IRONCAD.Interop.IVariable
Imports ICADFeatureContainer = IRONCAD.Interop.IFeatureContainer
Imports ICADFeatures = IRONCAD.Interop.IFeatures
Imports ICADFeature = IRONCAD.Interop.IFeature
Imports ICADPage = IRONCAD.Interop.IPage
Imports ICADGetICOpenDialogs = IRONCAD.Interop.IGetICOpenDialogs
Imports ICADComponent = IRONCAD.Interop.IComponent
Imports ICADComponents = IRONCAD.Interop.IComponents
Imports IronCADCOMInterop

Imports ICADHistoryComponent = IRONCAD.Interop.IHistoryComponent
Imports ICADHistoryShape = IRONCAD.Interop.IHistoryShape
Imports ICADHistoryShapes = IRONCAD.Interop.IHistoryShapes
Imports ICADSweepComponent = IRONCAD.Interop.ISweepComponent
Imports ICADProfileComponent = IRONCAD.Interop.IProfileComponent
Imports ICADPathComponent = IRONCAD.Interop.IPathComponent
Imports CADApp = IRONCAD.Interop.IApplication
Imports CADBase = IRONCAD.Interop.IBase

Imports IRONCAD.Interop.Utilities
Imports IRONCAD.Interop.IUtilities
Imports ICADUnitSwitcher = IRONCAD.Interop.Utilities.IUnitSwitcher
Imports ICADSimpleSolid = IRONCAD.Interop.Utilities.ISimpleSolid
Imports ICADVector = IRONCAD.Interop.Utilities.IVector
Imports ICADVectors = IRONCAD.Interop.Utilities.IVectors
Imports ICADPoint = IRONCAD.Interop.Utilities.IPoint
Imports ICADPoints = IRONCAD.Interop.Utilities.IPoints
Imports ICADMeasure = IRONCAD.Interop.Utilities.IMeasure
Imports ICADTransform = IRONCAD.Interop.Utilities.ITransform
Imports ICADMatrix = IRONCAD.Interop.Utilities.IMatrix
Imports IRONCAD.Interop.Variables
Imports CADUnit = ICAOCommon.UnitUtils.ICUnit
Imports CADSystemUtils = GARSAVIKMain.SystemUtils
Imports IRONCAD.Interop

Partial Module GeometryUtils

    ''' <summary>
    ''' dblDiam sets the stem width and the extrusion depth, dblLargh sets the head width, and
    ''' dblAlt sets the head height.
    ''' </summary>
    Public Sub CreaTestaT(ByVal parent As Object, ByVal dblDiam As Double, ByVal dblLargh As Double, ByVal dblAlt As Double)
        Dim Hist As Object = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        Dim tSweep As Object, pathT As Object

        'Creazione Testa T

        Dim tShape As Object = Hist.Shapes(EyeShapeTypes.triExtrudeShape).Add
        InitializeSizebox(tShape, dblLargh, dblLargh, dblDiam)
        SetShapePosition(tShape, 0, 0, 0)
        SetShapeAnchorPosition(tShape, 0, 0, 0)
        SetShapeRotation(tShape, 1, 0, 0, 90)
        tShape.Name = "Head"

        Dim tProfile As Object = tShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim tProf = tProfile.Profile
        ' The profile is shifted by half the stem width along X and turned 90 degrees about Y, on
        ' top of the shape's own 90-degree turn about X, so the outline coordinates below are in
        ' this profile frame.
        SetShapePosition(tProf, -dblDiam / 2, 0, 0)
        SetShapeRotation(tProf, 0, 1, 0, 90)

        ' Crea il path
        Dim dblSmussi As Double = dblAlt / 5 * 2
        ' The stem reaches this far below the head: one centimetre expressed in millimetres.
        Dim dblGap As Double = ConvertFromUnitToUnit(parent.page, 1, CADUnit.cadUnitCentimeter, CADUnit.cadUnitMillimeter)
        pathT = tProf.Components(EyeShapeComponentTypes.triPath).Add()
        ' The closed outline is a narrow stem of width dblDiam from -dblGap up to 0, topped by a
        ' head of width dblLargh and height dblAlt whose two top corners are chamfered by
        ' dblSmussi (2/5 of the height). Example: dblDiam 8, dblLargh 20, dblAlt 10 give a chamfer
        ' of 4, and the X values used are -4, -10, -6, 6, 10 and 4.
        pathT.SetStartPoint(-dblDiam / 2, -dblGap)
        pathT.AddLineTo(-dblDiam / 2, 0)
        pathT.AddLineTo(-dblLargh / 2, 0)
        pathT.AddLineTo(-dblLargh / 2, 0 + dblSmussi)
        pathT.AddLineTo(-dblLargh / 2 + dblSmussi, 0 + dblAlt)
        pathT.AddLineTo(dblLargh / 2 - dblSmussi, 0 + dblAlt)
        pathT.AddLineTo(dblLargh / 2, 0 + dblSmussi)
        pathT.AddLineTo(dblLargh / 2, 0)
        pathT.AddLineTo(dblDiam / 2, 0)
        pathT.AddLineTo(dblDiam / 2, -dblGap)
        pathT.AddLineTo(-dblDiam / 2, -dblGap)

        tSweep = tShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        ' The sweep's edit handles are switched off.
        tSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        ' Update rebuilds the shape from the new outline, and ResetSizeBox then runs on that
        ' rebuilt result.
        tShape.Update()
        tShape.ResetSizeBox()
    End Sub

    ''' <summary>
    ''' dblD, dblH and dblE feed the outline offset dblb = dblD/sqrt(2) - dblE/2. Example: dblD 20
    ''' and dblE 10 give dblb ≈ 14.142 - 5 = 9.142.
    ''' </summary>
    Public Sub CreaTestaQuadra(ByVal parent As Object, ByVal dblD As Double, ByVal dblH As Double, ByVal dblE As Double)
        Dim pathQ As Object, tSweep As Object

        'Creazione Testa Quadra

        Dim dblb As Double = dblD / (Math.Sqrt(2)) - dblE / 2

        Dim Hist As Object = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        Dim tShape As Object = Hist.Shapes(EyeShapeTypes.triExtrudeShape).Add
        InitializeSizebox(tShape, dblD / 2, dblD / 2, dblH)
        SetShapePosition(tShape, 0, 0, 0)
        SetShapeAnchorPosition(tShape, 0, 0, 0)
        tShape.Name = "Head"

        Dim tProfile As Object = tShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim tProf = tProfile.Profile
        SetShapePosition(tProf, 0, 0, 0)

        ' Crea il path
        pathQ = tProf.Components(EyeShapeComponentTypes.triPath).Add()
        ' The outline has eight vertices built only from ±dblE/2 and ±dblb, and its last point
        ' returns to the start to close it.
        pathQ.SetStartPoint(-dblE / 2, dblb)
        pathQ.AddLineTo(-dblb, dblE / 2)
        pathQ.AddLineTo(dblb, dblE / 2)
        pathQ.AddLineTo(dblE / 2, dblb)
        pathQ.AddLineTo(dblE / 2, -dblb)
        pathQ.AddLineTo(dblb, -dblE / 2)
        pathQ.AddLineTo(-dblb, -dblE / 2)
        pathQ.AddLineTo(-dblE / 2, -dblb)
        pathQ.AddLineTo(-dblE / 2, dblb)

        tSweep = tShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        tSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        tShape.Update()
        tShape.ResetSizeBox()

        ' This runs after the head has been updated, so the subtracting shape is added after the
        ' head in the same history; bottom False keeps the cut profile's offsets on the positive
        ' side.
        ReshapeTestaQuadra(parent, dblD, dblH, False)

    End Sub

    ''' <summary>
    ''' Adds a revolved shape set to subtract, anchored at depth -dblH. Its small profile starts at
    ''' radius dblD/2 and reaches outward by about 1.12 times dblR, where dblR = dblD/5.
    ''' </summary>
    Private Sub ReshapeTestaQuadra(ByVal parent As Object, ByVal dblD As Double, ByVal dblH As Double, ByVal bottom As Boolean)
        Dim tSweep As Object


        Dim dblR As Double = dblD / 5
        Dim Hist As Object = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        Dim tShape As Object = Hist.Shapes(EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(tShape, dblR, dblR, dblR)
        SetShapeAnchorPosition(tShape, 0, 0, -dblH)
        SetShapePosition(tShape, 0, 0, 0)
        tSweep = tShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        tSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triOperationType).value = IronCADCOMInterop.EyeShapeOperationTypes.triSubtract
        tSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles
        tShape.Name = "Head Reshape"

        Dim tProfile As Object = tShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim tProf = tProfile.Profile
        SetShapePosition(tProf, 0, 0, 0)

        ' Crea il path
        Dim y As Double = dblR * Math.Cos(Math.PI / 180 * 30)
        ' y and x are dblR times cos 30° and sin 30°. Example: dblD 20 gives dblR 4, y ≈ 3.464 and
        ' x = 2, so the outline runs (10,0), (13.464,-2), (14.464,-2), (14.464,0.5), (10,0.5),
        ' then back to (10,0).
        Dim x As Double = dblR * Math.Sin(Math.PI / 180 * 30)
        Dim sens As Integer
        ' sens mirrors the profile's vertical offsets: with bottom True, the -x and dblR/8 offsets
        ' flip sign.
        If bottom Then
            sens = -1
        Else
            sens = 1
        End If

        Dim pathT As Object = tProf.Components(EyeShapeComponentTypes.triPath).Add()
        pathT.SetStartPoint(dblD / 2, 0)
        pathT.AddLineTo(dblD / 2 + y, -x * sens)
        pathT.AddLineTo(dblD / 2 + y + dblR / 4, -x * sens)
        pathT.AddLineTo(dblD / 2 + y + dblR / 4, dblR / 8 * sens)
        pathT.AddLineTo(dblD / 2, dblR / 8 * sens)
        pathT.AddLineTo(dblD / 2, 0)

        tShape.Update()
        tShape.ResetSizeBox()
    End Sub


    ''' <summary>
    ''' Round head: a profile revolved into a dome of height dblH over a base radius of dblD/2.
    ''' </summary>
    Public Sub CreaTestaTonda(ByVal parent As Object, ByVal dblD As Double, ByVal dblH As Double)
        Dim Hist As Object = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)
        Dim tSweep As Object, pathT As Object

        'Creazione Testa Tonda

        Dim tShape As Object = Hist.Shapes(EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(tShape, dblD, dblD, dblH)
        ' The anchor and the profile are both offset by half the diameter in X and Y, so the
        ' outline's origin sits at the same point as the shape's anchor.
        SetShapeAnchorPosition(tShape, dblD / 2, dblD / 2, 0)
        SetShapePosition(tShape, 0, 0, 0)
        tShape.Name = "Head"

        Dim tProfile As Object = tShape.Components(EyeShapeComponentTypes.triProfile).Item(1)
        Dim tProf = tProfile.Profile
        SetShapePosition(tProf, dblD / 2, dblD / 2, 0)
        ' Crea il path
        pathT = tProf.Components(EyeShapeComponentTypes.triPath).Add()
        ' The outline is the vertical axis from 0 to dblH, then an arc down to radius dblD/2 at
        ' height 0, then back along the base. The arc's roundness comes from GetEllipticalRatio
        ' applied to the height and the radius.
        Dim dblRoundness As Double = GetEllipticalRatio(dblH, dblD / 2)
        pathT.SetStartPoint(0, 0)
        pathT.AddLineTo(0, dblH)
        pathT.AddArcTo(dblD / 2, 0, dblRoundness)
        pathT.AddLineTo(0, 0)

        tSweep = tShape.Components(EyeShapeComponentTypes.triSweep).Item(1)
        tSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        tShape.Update()
        tShape.ResetSizeBox()
    End Sub


End Module
