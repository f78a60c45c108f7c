' Builds three revolved bodies inside the parent shape: a ring nut with a chamfered thread bore, a
' plain cylindrical top nut and a sloped flange. Each routine follows the same sequence. It adds a
' turn shape to the first history item of the parent, sizes and anchors it, switches off its edit
' handles and names it. It then draws a closed half-section in the profile plane, with X as the
' radius and Y as the height, before calling Update and ResetSizeBox. Only the ring nut goes on to
' apply a thread surface finish and then passes the finished body to CreaTaglioGhiera.
Partial Module GeometryUtils

#Region "NUT"

    ''' <summary>
    ''' Builds the ring nut. dblD is the outer diameter and dblD1 is the diameter where the outer
    ''' top chamfer ends. dblB is the height, dblDf and dblPitch set the bore, and dHB chooses
    ''' between the stepped and the plain profile. The profile must exist before the thread finish
    ''' and the final Update, and the cut runs last on the finished body.
    ''' </summary>
    Public Sub creaGhiera(ByVal parent As Object, ByVal dblD As Double, ByVal dblD1 As Double, ByVal dblDf As Double, ByVal dblB As Double, _
                            ByVal dblS As Double, ByVal dblT As Double, ByVal dblPitch As Double, ByVal intCave As Integer, ByVal dHB As Double)

        Dim iBody As Object
        Dim iProfile As Object
        Dim iPath As Object

        Dim historico As Object
        Dim corpo As Object
        Dim profile As Object

        ' The new body is always added to the first item of the parent's history components.
        historico = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        '---Creazione corpo-------------------------------------------------------- -------------
        corpo = historico.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        ' The X and Y of the size box get half of dblD, while creaTopNut and creaFlangiaDado pass
        ' the full diameter.
        Call InitializeSizebox(corpo, dblD / 2, dblD / 2, dblB)
        Call SetShapeAnchorPosition(corpo, 0, 0, 0)
        Call SetShapePosition(corpo, 0, 0, 0)
        iBody = corpo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        'Disable the shape operations edits handles on the shape
        iBody.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        corpo.Name = "Body"
        '----------------------------------------------------------------------- Creazione Body End
        ''---Creazione del profilo-------------------------------------------------------- -------------
        iProfile = corpo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        profile = iProfile.Profile

        Call SetShapePosition(profile, 0, 0, 0)

        '--- Aggiunta del Path -Profilo---
        dblDf = dblDf - dblPitch
        ' dblDf has just been reduced by one pitch; it is ByVal, so the caller's value is
        ' unchanged. That reduced value sets the bore radius here and is also what the thread
        ' finish receives later. Example: dblDf 30 and pitch 1.5 give a bore radius of 14.25.
        iPath = profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add

        'Costruire la ghiera seguendo gli angoli derivati dalla ghiera originale, appuntita oppure rettangolare
        If dHB > 0 Then
            ' With a base step, the outline starts at the shoulder radius, rises dHB and steps out
            ' to the outer radius. It then runs a 45° chamfer back to the shoulder at the top;
            ' Sin/Cos is the tangent, which is 1 here. Example: D 40, D1 36, B 10 start the
            ' chamfer at height 10 - 2 = 8.
            iPath.SetStartPoint(dblD1 / 2, 0)
            iPath.AddLineTo(dblD1 / 2, dHB)
            iPath.AddLineTo(dblD / 2, dHB)
            iPath.AddLineTo(dblD / 2, dblB - (dblD - dblD1) / 2 * Math.Sin(45 * Math.PI / 180) / Math.Cos(45 * Math.PI / 180))
            iPath.AddLineTo(dblD1 / 2, dblB)
            ' The outline then crosses the top to the bore, which has 45° chamfers half a pitch
            ' deep at both ends. With pitch 1.5 and a reduced dblDf of 28.5, the chamfer corners
            ' sit at radius 15 and at heights 0.75 and B - 0.75.
            iPath.AddLineTo(dblDf / 2 + dblPitch / 2, dblB)
            iPath.AddLineTo(dblDf / 2, dblB - dblPitch / 2 * Math.Sin(45 * Math.PI / 180) / Math.Cos(45 * Math.PI / 180))
            iPath.AddLineTo(dblDf / 2, dblPitch / 2 * Math.Sin(45 * Math.PI / 180) / Math.Cos(45 * Math.PI / 180))
            iPath.AddLineTo(dblDf / 2 + dblPitch / 2, 0)
            iPath.AddLineTo(dblD1 / 2, 0)
        Else
            ' When dHB is zero or negative, the outer wall rises straight from the base and the
            ' top chamfer uses 30°. With D 40, D1 36, B 10 the drop is 2 × tan 30° ≈ 1.155, so the
            ' wall ends at about 8.845.
            iPath.SetStartPoint(dblD / 2, 0)
            iPath.AddLineTo(dblD / 2, dblB - (dblD - dblD1) / 2 * Math.Sin(30 * Math.PI / 180) / Math.Cos(30 * Math.PI / 180))
            iPath.AddLineTo(dblD1 / 2, dblB)
            iPath.AddLineTo(dblDf / 2 + dblPitch / 2, dblB)
            iPath.AddLineTo(dblDf / 2, dblB - dblPitch / 2 * Math.Sin(45 * Math.PI / 180) / Math.Cos(45 * Math.PI / 180))
            iPath.AddLineTo(dblDf / 2, dblPitch / 2 * Math.Sin(45 * Math.PI / 180) / Math.Cos(45 * Math.PI / 180))
            iPath.AddLineTo(dblDf / 2 + dblPitch / 2, 0)
            ' Returning to the start point closes the section.
            iPath.AddLineTo(dblD / 2, 0)
        End If

        '-----Thread texture point----------
        Dim dblFinishX, dblFinishY As Double

        ' X and Y are a quarter of the reduced dblDf, converted with
        ' PageUnitsToCent.
        dblFinishX = PageUnitsToCent(parent.page, dblDf / 4)
        dblFinishY = dblFinishX
        Dim dblFinishZ As Double

        ' Z puts the thread finish reference at half the nut height, converted with the same
        ' page-unit routine as X and Y.
        dblFinishZ = PageUnitsToCent(parent.page, dblB / 2)

        ' Any earlier finish on the parent is cleared before the thread finish is set on the body.
        ' The finish gets the reduced dblDf as its diameter and 1.75 times the pitch as its last
        ' argument.
        Call ResetSurfaceFinish(parent)
        Call SetSurfaceFinishThread(corpo, dblFinishX, dblFinishY, dblFinishZ, dblDf, dblPitch * 1.75)

        ' Update builds the geometry from the profile, and only after that is the size box reset.
        corpo.Update()
        corpo.ResetSizeBox()
        ' This is called only after the body is updated. It receives the original outer diameter
        ' and height together with dblS, dblT and intCave.
        CreaTaglioGhiera(parent, dblD, dblB, dblS, dblT, intCave)
    End Sub

    ''' <summary>
    ''' Builds a plain ring from a rectangular half-section that runs from the hole radius to the
    ''' outer radius and is dblHeight tall, with one optional rounded corner. Unlike the ring nut,
    ''' it has no thread finish and no follow-up cut.
    ''' </summary>
    Public Sub creaTopNut(ByVal parent As Object, ByVal dblDiam As Double, _
                             ByVal dblHole As Double, ByVal dblHPlacement As Double, ByVal dblHeight As Double, ByVal dFillet As Double)

        Dim iBody As Object
        Dim iProfile As Object
        Dim iPath As Object
        Dim historico As Object
        Dim corpo As Object
        Dim profile As Object

        historico = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        '---Creazione corpo-------------------------------------------------------- -------------------------------------------------------------------------------------------------------

        corpo = historico.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add

        ' Set the initial size of the bounding box.
        Call InitializeSizebox(corpo, dblDiam, dblDiam, dblHeight)

        ' The anchor is set at Z = -dblHPlacement, whereas the other two routines anchor at zero,
        ' so here dblHPlacement shifts the body against its anchor along Z.
        Call SetShapeAnchorPosition(corpo, 0, 0, -dblHPlacement)
        ' Set the origin for the dimensions to the same position as the Parametric Anchor Point.
        Call SetShapePosition(corpo, 0, 0, 0)

        iBody = corpo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)

        'Disable the shape operations edits handles on the shape
        iBody.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        corpo.Name = "Body"
        '----------------------------------------------------------------------- Creazione Body End'''

        ''---Creazione del profilo-------------------------------------------------------- -------------------------------------------------------------------------------------------------------
        iProfile = corpo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        profile = iProfile.Profile

        ' Set the point on the plane that the path begins from.
        Call SetShapePosition(profile, 0, 0, 0)

        '--- Aggiunta del Path -Profilo---'''
        Dim dblDx As Double
        ' dblDx is the radial wall thickness. Diameter 20 and hole 8 give 6, so the outer edge
        ' lands at 4 + 6 = 10, which is dblDiam / 2.
        dblDx = (dblDiam - dblHole) / 2
        iPath = profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add

        iPath.SetStartPoint(dblHole / 2, 0)
        iPath.AddLineTo(dblHole / 2 + dblDx, 0)
        iPath.AddLineTo(dblHole / 2 + dblDx, dblHeight)
        iPath.AddLineTo(dblHole / 2, dblHeight)
        iPath.AddLineTo(dblHole / 2, 0)

        ' A fillet is added only for a positive radius, at index 3 of the path's four-corner loop;
        ' zero or a negative value leaves every corner sharp.
        If dFillet > 0 Then iPath.AddFilletAt(3, dFillet)

        corpo.Update()
        corpo.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Builds the flange as its own body named "Flange". Its four-point section has a top edge that
    ''' slopes from dblHeight at the outer rim to a computed height at the inner wall.
    ''' </summary>
    Public Sub creaFlangiaDado(ByVal parent As Object, ByVal dblHole As Double, ByVal dblDiam As Double, ByVal dblHeight As Double)

        Dim iBody As Object
        Dim iProfile As Object
        Dim iPath As Object
        Dim historico As Object
        Dim corpo As Object
        Dim profile As Object

        historico = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        '---Creazione corpo-------------------------------------------------------- -------------------------------------------------------------------------------------------------------

        corpo = historico.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add

        ' Set the initial size of the bounding box.
        Call InitializeSizebox(corpo, dblDiam, dblDiam, dblHeight)

        Call SetShapeAnchorPosition(corpo, 0, 0, 0)
        ' Set the origin for the dimensions to the same position as the Parametric Anchor Point.
        Call SetShapePosition(corpo, 0, 0, 0)

        iBody = corpo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)

        'Disable the shape operations edits handles on the shape
        iBody.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        corpo.Name = "Flange"
        '----------------------------------------------------------------------- Creazione Body End'''

        ''---Creazione del profilo-------------------------------------------------------- -------------------------------------------------------------------------------------------------------
        iProfile = corpo.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        profile = iProfile.Profile

        ' Set the point on the plane that the path begins from.
        Call SetShapePosition(profile, 0, 0, 0)

        '--- Aggiunta del Path -Profilo---'''

        Dim dHFG, dDFG, dY1 As Double
        ' The inner wall sits 10% outside the hole radius and dDFG is the radial width left up to
        ' the outer radius. dY1 is the outer radius times tan 20°.
        dHFG = dblHole / 2 * 1.1
        dDFG = (dblDiam / 2) - dHFG
        dY1 = (dHFG + dDFG) * Math.Tan(20 / 180 * Math.PI)

        iPath = profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ''ADD PATH'''
        iPath.SetStartPoint(dHFG, 0)
        iPath.AddLineTo(dHFG + dDFG, 0)
        iPath.AddLineTo(dHFG + dDFG, dblHeight)
        ' The top slopes from (outer radius, dblHeight) to the inner wall at dY1, which does not
        ' depend on dblHeight. Example: hole 10 and diameter 30 give an inner radius of 5.5, a
        ' width of 9.5 and dY1 = 15 × tan 20° ≈ 5.46.
        iPath.AddLineTo(dHFG, dY1)
        iPath.AddLineTo(dHFG, 0)

        corpo.Update()
        corpo.ResetSizeBox()

    End Sub

#End Region

End Module
