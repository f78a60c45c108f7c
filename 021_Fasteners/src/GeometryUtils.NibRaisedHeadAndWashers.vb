' Builds fastener solids in the IronCAD scene: a triangular fin, a countersunk head with a domed
' cap, a flat washer and a spring washer. Each routine takes the first history component of parent
' and adds one extrude or turn shape. It sizes and places that shape, draws a closed 2D profile
' path and turns off the sweep's edit handles. Only then does it call Update and ResetSizeBox. The
' spring washer routine ends by passing its dimensions on to creaTaglioRosetta.
Imports System.Math

Partial Friend Module GeometryUtils


    ''' <summary>
    ''' Builds the fin as a triangle extruded V1 thick, V1/2 each way, in a V2 by V2 by V1 size box.
    ''' It is then turned 90 degrees about Y and placed just inside the shank radius, dblAltTesta
    ''' below the origin. dblV3 is an angle in degrees.
    ''' </summary>
    Public Sub CreaNasello1(ByVal parent As Object, _
                            ByVal dblV1 As Double, _
                            ByVal dblV2 As Double, _
                            ByVal dblV3 As Double, _
                            ByVal dblDiamGambo As Double, _
                            ByVal dblAltTesta As Double)

        Dim ICAEye As Object
        Dim ICAShp As Object
        Dim ICAPath As Object
        Dim ICAProfile As Object
        Dim ICAProfileShape As Object
        Dim ICASweep As Object


        Dim ICPosCyl As New ICAOCommon.ICPosition
        Dim dblTH As Double
        Dim dblAngolo As Double
        Dim dblAngolo2 As Double
        Dim dblRaggio As Double
        Dim dblX As Double
        Dim dOffset As Double

        ' dblAngolo2 always comes out as 110 degrees because the V3/2 terms cancel: 180 - (75 -
        ' V3/2) - (V3/2 - 5). Example with V3 = 90: dblTH = 30, dblAngolo = 40, dblAngolo2 = 110.
        dblTH = 90.0 - (dblV3 / 2.0) - 15.0 'angolo all'apice
        dblAngolo = (dblV3 / 2.0 - 5) 'angolo alla base
        dblAngolo2 = 180.0 - dblTH - dblAngolo
        ' dblRaggio is the hypotenuse whose side opposite half of V3 is V1. With V3 = 90 it is V1
        ' / sin 45 = 1.414 V1.
        dblRaggio = dblV1 / Math.Sin((dblV3 / 2.0) * (PI / 180.0))
        ' Law of sines, R sin(dblTH) / sin(dblAngolo2). With V3 = 90 this gives 1.414 V1 * 0.5 /
        ' 0.940 = 0.752 V1.
        dblX = dblRaggio * Math.Sin(dblTH * (PI / 180.0)) / Math.Sin(dblAngolo2 * (PI / 180.0))

        ICAEye = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        ICAShp = ICAEye.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add()
        InitializeSizebox(ICAShp, dblV2, dblV2, dblV1)
        Call SetShapeAnchorPosition(ICAShp, 0, 0, dblV1 / 2.0)
        Call SetShapePosition(ICAShp, 0, 0, 0)
        ICPosCyl.Shape = ICAShp
        ICPosCyl.PosX = 0.0
        ' Places the fin 0.1 mm, converted to inches through parent.page, inside the shank radius,
        ' so its base lies within the shank rather than on its surface.
        ICPosCyl.PosY = (dblDiamGambo / 2.0) - ConvertFromUnitToUnit(parent.page, 0.1, ICAOCommon.UnitUtils.ICUnit.icMILLIMETER, ICAOCommon.UnitUtils.ICUnit.icINCH)
        ICPosCyl.PosZ = -dblAltTesta
        ICPosCyl.RotX = 0.0
        ICPosCyl.RotY = 1.0
        ICPosCyl.RotZ = 0.0
        ICPosCyl.RotAngle = 90
        ICPosCyl.SetShapePosition()
        ' ICPosCyl only serves to apply the pose and is released once SetShapePosition has run.
        ICPosCyl = Nothing

        ICAShp.Name = "Fin"
        ICAPath = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        ICAProfile = ICAPath.Profile
        ' The profile plane is lifted to V1/2, the same Z as the shape anchor.
        Call SetShapePosition(ICAProfile, 0, 0, dblV1 / 2)

        ICASweep = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)

        ICASweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        ' Equal up and down distances give a total thickness of V1, centred on the profile plane.
        ICASweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triExtrudeDistUp).Value = dblV1 / 2
        ICASweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triExtrudeDistDown).Value = dblV1 / 2

        dOffset = ConvertFromUnitToUnit(parent.page, 0.1, ICAOCommon.UnitUtils.ICUnit.icMILLIMETER, ICAOCommon.UnitUtils.ICUnit.icINCH)

        ICAProfileShape = ICAProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add()
        With ICAProfileShape
            Call .SetStartPoint(0, 0)
            ' -cos(V3/2) * dblRaggio equals -V1 / tan(V3/2). With V3 = 90 the apex lands at (-V1 -
            ' 0.1 mm, V1 + 0.1 mm), pushed out by dOffset on both axes.
            Call .AddLineTo(-Math.Cos((dblV3 / 2) * (PI / 180)) * dblRaggio - dOffset, dblV1 + dOffset)
            ' The third corner lies dblX from the un-offset apex, along a line tilted 5 degrees
            ' below horizontal. With V3 = 90 it is about (-0.251 V1, 0.934 V1). The next segment
            ' closes the triangle at the origin.
            Call .AddLineTo(-Math.Cos((dblV3 / 2) * (PI / 180)) * dblRaggio + dblX * Cos(5 * (PI / 180)), dblV1 - dblX * Sin(5 * (PI / 180)))
            Call .AddLineTo(0, 0)
        End With


        ' Update runs only after the profile and sweep variables are set, and ResetSizeBox follows
        ' on the rebuilt shape.
        Call ICAShp.Update()
        Call ICAShp.ResetSizeBox()
    End Sub '---CreaNasello1

    ''' <summary>
    ''' Revolves the half-section of a countersunk head. A cone of included angle dblAngle runs from
    ''' radius dblDiamMin/2 at the base to dblDiamMax/2. A straight side then rises to dblALt, and
    ''' an elliptical cap of height dblHCalotta closes on the axis.
    ''' </summary>
    Public Sub CreaTestaSvasataCalotta(ByVal parent As Object, _
                                       ByVal dblDiamMax As Double, _
                                       ByVal dblALt As Double, _
                                       ByVal dblDiamMin As Double, _
                                       ByVal dblAngle As Double, _
                                       ByVal dblHCalotta As Double)

        Dim ICAEye As Object
        Dim ICAShp As Object
        Dim ICAPath As Object
        Dim ICAProfile As Object
        Dim ICAProfileShape As Object
        Dim ICASweep As Object
        Dim dblCatetoPicc As Double
        Dim dblRatio As Double
        Dim dblSemiDiamMax As Double
        Dim dblSemiDiamMin As Double
        Dim dblCatC As Double

        dblSemiDiamMax = dblDiamMax / 2.0
        dblSemiDiamMin = dblDiamMin / 2.0
        dblCatetoPicc = dblSemiDiamMax - dblSemiDiamMin

        ' dblCatC is the cone height, (Rmax - Rmin) / tan(dblAngle / 2). Example with Dmax 10,
        ' Dmin 6 and angle 90: 2 / tan 45 = 2, so the cone rises 2 before the straight side
        ' begins.
        dblCatC = dblCatetoPicc * Cos((dblAngle / 2) * (PI / 180)) / Sin((dblAngle / 2) * (PI / 180))
        ICAEye = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        ICAShp = ICAEye.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add()
        InitializeSizebox(ICAShp, dblDiamMax, dblDiamMin, dblALt)
        Call SetShapeAnchorPosition(ICAShp, dblDiamMax / 2, dblDiamMax / 2, dblALt)
        Call SetShapePosition(ICAShp, 0, 0, 0)

        ICAShp.Name = "Head"

        ICAPath = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        ICAProfile = ICAPath.Profile
        Call SetShapePosition(ICAProfile, dblDiamMax / 2.0, dblDiamMax / 2.0, 0)

        ICAProfileShape = ICAProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add()

        ' GetEllipticalRatio gets the cap height and the maximum radius. Its result, negated,
        ' shapes the arc from (Rmax, dblALt) to the axis at dblALt + dblHCalotta.
        dblRatio = GetEllipticalRatio(dblHCalotta, dblDiamMax / 2.0)
        With ICAProfileShape
            Call .SetStartPoint(0, 0)
            Call .AddLineTo(dblDiamMin / 2.0, 0)
            Call .AddLineTo(dblDiamMax / 2.0, dblCatC)
            Call .AddLineTo(dblDiamMax / 2.0, dblALt)
            Call .AddArcTo(0, dblALt + dblHCalotta, -dblRatio)
            ' Returning along the axis to the origin closes the profile that is revolved.
            Call .AddLineTo(0, 0)
        End With

        ICASweep = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        ICASweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        Call ICAShp.Update()
        Call ICAShp.ResetSizeBox()
    End Sub '---CreaTestaSvasataCalotta

    ''' <summary>
    ''' Builds a flat washer by extruding the region between two concentric circles of diameter
    ''' dblDiamExt and dblDiamInt. dblSpess goes into the size box as the depth.
    ''' </summary>
    Public Sub CreaRosettaNormale(ByVal parent As Object, _
                                  ByVal dblDiamExt As Double, _
                                  ByVal dblDiamInt As Double, _
                                  ByVal dblSpess As Double)

        Dim ICAEye As Object
        Dim ICAShp As Object
        Dim ICAPath As Object
        Dim ICAProfile As Object
        Dim ICASweep As Object


        ICAEye = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        ICAShp = ICAEye.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add()

        InitializeSizebox(ICAShp, dblDiamExt / 2.0, dblDiamExt / 2.0, dblSpess)
        Call SetShapePosition(ICAShp, 0.0, 0.0, 0.0)
        Call SetShapeAnchorPosition(ICAShp, 0.0, 0.0, 0.0)

        ICAShp.Name = "Body"

        ICAProfile = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        Dim ICAProfiles As Object = ICAProfile.Profile
        Call SetShapePosition(ICAProfiles, 0.0, 0.0, 0.0)

        ICAPath = ICAProfiles.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add()

        With ICAPath
            Call .SetStartPoint(0, 0)
            Call .AddEllipse(0, 0, dblDiamExt / 2.0)
        End With

        ' This second circle is added to the same profile as the first. Together they bound a ring
        ' of width (dblDiamExt - dblDiamInt) / 2; for example, 10 and 5.3 give 2.35.
        ICAPath = ICAProfiles.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add()

        With ICAPath
            Call .SetStartPoint(0, 0)
            Call .AddEllipse(0, 0, dblDiamInt / 2.0)
        End With

        ICASweep = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        ICASweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ' Surface finish on parent is reset before Update, in the same order as in the spring
        ' washer routine.
        Call ResetSurfaceFinish(parent)

        Call ICAShp.Update()
        Call ICAShp.ResetSizeBox()
    End Sub 'CreaRosettaNormale

    ''' <summary>
    ''' Builds a spring washer by revolving a rectangular cross-section, optionally rounding two of
    ''' its corners. creaTaglioRosetta then cuts the result.
    ''' </summary>
    Public Sub creaRosettaElastica(ByVal parent As Object, _
                                   ByVal dblDiamExt As Double, _
                                   ByVal dblDiamInt As Double, _
                                   ByVal dblSpess As Double, _
                                   ByVal dCut As Double, _
                                   ByVal dRound As Double)


        Dim ICAEye As Object
        Dim ICAShp As Object
        Dim ICAPath As Object
        Dim ICAProfile As Object
        Dim ICASweep As Object

        ICAEye = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        ICAShp = ICAEye.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add()

        InitializeSizebox(ICAShp, dblDiamExt / 2, dblDiamExt / 2, dblSpess)
        Call SetShapePosition(ICAShp, 0, 0, 0)
        Call SetShapeAnchorPosition(ICAShp, 0, 0, 0)

        ICAShp.Name = "Body"

        ICAProfile = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        Dim ICAProfiles As Object = ICAProfile.Profile
        Call SetShapePosition(ICAProfiles, 0.0, 0.0, 0.0)

        ICAPath = ICAProfiles.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add()

        ' The rectangle is drawn in radius/height coordinates, from Rint to Rext and from 0 to
        ' dblSpess. With Ext 10.2, Int 5.1 and Spess 1.3 it spans x 2.55 to 5.1 and y 0 to 1.3.
        With ICAPath
            Call .SetStartPoint(dblDiamExt / 2, 0)
            Call .AddLineTo(dblDiamInt / 2, 0)
            Call .AddLineTo(dblDiamInt / 2, dblSpess)
            Call .AddLineTo(dblDiamExt / 2, dblSpess)
            Call .AddLineTo(dblDiamExt / 2, 0)
            ' Fillets are added only for a positive dRound; zero or a negative value leaves sharp
            ' corners. The two calls round the path vertices at indices 3 and 2.
            If dRound > 0 Then
                Call .AddFilletAt(3, dRound)
                Call .AddFilletAt(2, dRound)
            End If
        End With

        ICASweep = ICAShp.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        ICASweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        Call ResetSurfaceFinish(parent)

        Call ICAShp.Update()
        Call ICAShp.ResetSizeBox()
        ' The cut comes last, after Update, so it acts on the finished ring. dCut is passed on
        ' unchanged.
        creaTaglioRosetta(parent, dblDiamExt, dblDiamInt, dblSpess, dCut)
    End Sub '---creaRosettaElastica

End Module
