' Adds solid features to an IronCAD part through its COM interop. Each routine takes the first
' history component of the parent, adds a shape, sizes and positions it, draws a closed path in
' its profile and turns off the sweep's edit handles, then calls Update followed by ResetSizeBox.
' The slot routine cuts a rectangular subtract extrusion and repeats it around Z by copying and
' rotating. The flange routine turns a profile with an arc blend and a 30 degree line. The shank
' routine turns a body with tapered ends, adds a thread surface finish and returns the shape.
Imports IRHoles = Fasteners.IronCADHoles
Imports ICADCOMInterop = IronCADCOMInterop
Imports System.Reflection

Partial Module GeometryUtils

    Private Sub creaTaglioGhiera(ByVal parent As Object, ByVal dblD As Double, ByVal dblB As Double, ByVal dblS As Double, ByVal dblT As Double, ByVal numCave As Integer)
        Dim tHis
        tHis = parent.Components(ICADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)
        'crea la creaTaglio
        Dim tExtD
        tExtD = tHis.Shapes(ICADCOMInterop.EyeShapeTypes.triExtrudeShape).Add

        InitializeSizebox(tExtD, dblS, dblT, dblB)

        SetShapePosition(tExtD, 0, 0, 0)
        SetShapeAnchorPosition(tExtD, 0, 0, 0)

        tExtD.Name = "Recess"

        Dim tProfD, tProfCompD
        tProfD = tExtD.Components(ICADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)

        Dim Profile As Object
        Profile = tProfD.Profile()

        SetShapePosition(Profile, 0, 0, 0)

        tProfCompD = Profile.Components(ICADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ' The slot is dblS wide, centred on X, and runs from dblT below radius dblD/2 to 0.2
        ' beyond it. For dblD=20 and dblT=2, it spans y=8 to y=10.2.
        tProfCompD.SetStartPoint(dblS / 2, dblD / 2 - dblT)
        tProfCompD.AddLineTo(dblS / 2, dblD / 2 + 0.2)
        tProfCompD.AddLineTo(-dblS / 2, dblD / 2 + 0.2)
        tProfCompD.AddLineTo(-dblS / 2, dblD / 2 - dblT)
        tProfCompD.AddLineTo(dblS / 2, dblD / 2 - dblT)

        Dim tSweepD
        tSweepD = tExtD.Components(ICADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        tSweepD.Variable(ICADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = ICADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ' Subtract makes the extrusion remove material from the part instead of adding a body.
        tSweepD.Variable(ICADCOMInterop.EyeSolidComponentVariables.triOperationType).value = ICADCOMInterop.EyeShapeOperationTypes.triSubtract

        tExtD.Update

        tExtD.ResetSizeBox()

        Dim i As Integer
        ' This is the angular step between slots, for example 90 degrees for numCave=4. With
        ' numCave=1 the loop does not run, so only the first slot remains.
        Dim dblAngoloDiClace As Double = 360 / numCave

        For i = 1 To numCave - 1
            ' Each copy is taken from the shape rotated on the previous pass, so the steps add up.
            ' For numCave=3 the copies land at 120 and 240 degrees. The angle is converted to
            ' radians for Rotate.
            tExtD = tExtD.Copy(True)
            tExtD.Rotate(ICADCOMInterop.EyePositionAndAnchorComponentVariables.triZ, Math.PI / 180 * dblAngoloDiClace)

        Next


    End Sub

    Public Sub FlangiaSuEsagonale(ByVal parent As Object, ByVal dblDExt As Double, ByVal dblDHole As Double, ByVal dblRadius As Double)


        Dim tHis, tProfCompEsag, tSweepEsag, Profile As Object

        tHis = parent.Components(ICADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        Dim tExt
        tExt = tHis.Shapes(ICADCOMInterop.EyeShapeTypes.triTurnShape).Add()

        InitializeSizebox(tExt, dblDExt, dblDExt, dblDExt)
        SetShapeAnchorPosition(tExt, 0, 0, 0)
        SetShapePosition(tExt, 0, 0, 0)

        Dim tProfi, flangia

        tSweepEsag = tExt.Components(ICADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        tSweepEsag.Variable(ICADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = ICADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        tExt.Name = "Body"

        tProfi = tExt.Components(ICADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        Profile = tProfi.Profile()

        SetShapePosition(Profile, 0, 0, 0)

        ' The enlarged hole diameter feeds every point computed below, including the start and end
        ' of the path.
        dblDHole = dblDHole + 1

        'calcolo raccordo esagonale
        Dim xest As Double = dblDExt - dblDHole - dblRadius
        Dim yest As Double = dblRadius

        ' The arc centre is placed at 115 degrees from the arc start (xest, 0). For dblRadius=2,
        ' xcentro is about xest+0.85 and ycentro is about 3.81.
        Dim xcentro As Double = xest - dblRadius * Math.Cos(115 / 180 * Math.PI)
        Dim ycentro As Double = yest + dblRadius * Math.Sin(115 / 180 * Math.PI)

        ' distZero is the length along a 30 degree line from the arc centre to x=dblDHole/2. As a
        ' result xzero comes out equal to the hole radius, and yzero rises by distZero*sin30.
        Dim distZero As Double = (xcentro - dblDHole / 2) / Math.Cos(30 / 180 * Math.PI)
        Dim xzero As Double = xcentro - distZero * Math.Cos(30 / 180 * Math.PI)
        Dim yzero As Double = ycentro + distZero * Math.Sin(30 / 180 * Math.PI)

        ' The ratio passed to AddArcTo is derived from the arc start, its centre and dblRadius.
        Dim ratio As Double = calcEllipticalRatioUsingRadius(xest, 0, xcentro, ycentro, dblRadius)

        flangia = Profile.Components(ICADCOMInterop.EyeShapeComponentTypes.triPath).Add()
        flangia.SetStartPoint(-dblDHole / 2, 0)

        ' The path is drawn on negative X. It closes by returning to its start point at the hole
        ' radius.
        flangia.AddLineTo(-xest, 0)
        flangia.AddArcTo(-xcentro, ycentro, ratio)
        flangia.AddLineTo(-xzero, yzero)
        flangia.AddLineTo(-dblDHole / 2, 0)

        tExt.Update

        tExt.ResetSizeBox()

    End Sub

    Public Function CreaGamboViteNT(ByVal parent As Object, ByVal diamSup As Double, ByVal angSmSup As Double, ByVal DiamInf As Double, ByVal angSmInf As Double, ByVal lung As Double, ByVal passoFiletto As Double) As Object
        'gambo con rastremazione usando la filettatinhang

        Dim tHis, hiboltestext, tprofiext, Profile As Object

        tHis = parent.Components(ICADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        hiboltestext = tHis.Shapes(ICADCOMInterop.EyeShapeTypes.triTurnShape).Add()

        InitializeSizebox(hiboltestext, diamSup, diamSup, lung)
        SetShapeAnchorPosition(hiboltestext, diamSup / 2, diamSup / 2, lung)
        SetShapePosition(hiboltestext, 0, 0, 0)

        hiboltestext.Name = "Body"

        tprofiext = hiboltestext.Components(ICADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        Profile = tprofiext.Profile()
        SetShapePosition(Profile, diamSup / 2, diamSup / 2, 0)

        'creazione rastremazione
        Dim tgKer, tgKerExt, tgIP, diamint, esagono, passello As Object

        Dim diamTopEnd As Double = diamSup - passoFiletto
        Dim halfPSA As Double = (diamSup - diamTopEnd) / 2
        ' The top chamfer height is half the pitch times tan(angSmSup/2). For a pitch of 1.5 and
        ' 90 degrees, this gives 0.75 × 1 = 0.75.
        Dim heightSup As Double = Math.Abs(halfPSA * Math.Sin(Math.PI / 180 * angSmSup / 2) / Math.Cos(Math.PI / 180 * angSmSup / 2))

        Dim halfPSE As Double = (diamSup - DiamInf) / 2
        ' The bottom taper uses the same rule, with half the difference between diamSup and
        ' DiamInf.
        Dim heightInf As Double = Math.Abs(halfPSE * Math.Sin(Math.PI / 180 * angSmInf / 2) / Math.Cos(Math.PI / 180 * angSmInf / 2))

        tgIP = Profile.Components(ICADCOMInterop.EyeShapeComponentTypes.triPath).Add()
        tgIP.SetStartPoint(0, 0)
        tgIP.AddLineTo(DiamInf / 2, 0)
        tgIP.AddLineTo(diamSup / 2, heightInf)
        tgIP.AddLineTo(diamSup / 2, lung - heightSup)
        ' The shoulder steps in to 0.9995 of the radius before the chamfer line, for example from
        ' 5 to 4.9975 when diamSup is 10.
        tgIP.AddLineTo(diamSup / 2 * 0.9995, lung - heightSup)
        tgIP.AddLineTo(diamTopEnd / 2, lung)
        tgIP.AddLineTo(0, lung)
        tgIP.AddLineTo(0, 0)

        'Filetto

        Dim heightVite As Double = lung
        Dim diamExt As Double = diamSup
        Dim offX As Double = 0
        Dim offY As Double = 0
        ' The thread finish is centred half the length plus 0.5 along Z, converted with the page's
        ' units.
        Dim offZ As Double = PageUnitsToCent(parent.page, heightVite / 2 + 0.5)
        ' The parent's surface finish is reset before the thread finish is applied to the new
        ' shape.
        ResetSurfaceFinish(parent)
        SetSurfaceFinishThread(hiboltestext, offX, offY, offZ, diamExt, passoFiletto)

        Dim tSweepExt
        tSweepExt = hiboltestext.Components(ICADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        tSweepExt.Variable(ICADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = ICADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        hiboltestext.Update

        hiboltestext.ResetSizeBox()

        ' The turned shank is returned so that callers can keep working on it.
        Return hiboltestext

    End Function


End Module
