' Builds a fastener head as a revolved solid, in four variants: a plain cylinder, a button head, a
' cylinder with a slightly tapered side, and a cylinder topped by a domed cap. Each routine
' follows the same sequence on the parent's first history component. It adds a turn shape named
' Head, sizes and anchors it, and centres its profile on the shape. It then draws a closed
' half-section path whose x is the radius and y the height, so diameters are halved. Finally it
' disables the sweep's edit handles and calls Update before ResetSizeBox.
Option Strict Off
Option Explicit On

Imports System.Math
Imports IronCADCOMInterop

Partial Module GeometryUtils

    ''' <summary>
    ''' Creo la testa cilindrica liscia o zigrinata
    ''' </summary>
    Public Sub CreaTestaCilindrica(ByVal parent As Object, ByVal dblHpos As Double, ByVal dblD As Double, ByVal dblH As Double, ByVal dblR As Double)

        Dim oHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim oTN = oHistory.Shapes(EyeShapeTypes.triTurnShape).Add

        Call InitializeSizebox(oTN, dblD, dblD, dblH)
        ' dblHpos moves only the anchor height; the profile is still drawn from y = 0.
        Call SetShapeAnchorPosition(oTN, dblD / 2, dblD / 2, dblHpos)
        Call SetShapePosition(oTN, 0, 0, 0)

        oTN.Name = "Head"

        Dim oProfile = oTN.Components(EyeShapeComponentTypes.triProfile).Item(1)

        Dim oP1 = oProfile.Profile

        Call SetShapePosition(oP1, dblD / 2, dblD / 2, 0)

        Dim oPath = oP1.Components(EyeShapeComponentTypes.triPath).Add

        ' Rectangle half-section running axis, top, outer wall, base: D = 10, H = 5 gives a 5 by 5
        ' rectangle revolved into a disc 10 wide and 5 high.
        oPath.SetStartPoint(0, 0)
        oPath.AddLineTo(0, dblH)
        oPath.AddLineTo(dblD / 2, dblH)
        oPath.AddLineTo(dblD / 2, 0)
        oPath.AddLineTo(0, 0)
        ' The fillet goes on path vertex index 3 and is skipped when the radius is zero or
        ' negative.
        If dblR > 0 Then
            oPath.AddFilletAt(3, dblR)
        End If

        Dim oSweep = oTN.Components(EyeShapeComponentTypes.triSweep).Item(1)
        oSweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        ' ResetSizeBox is called after Update, once the solid has been rebuilt from the new
        ' profile.
        oTN.Update()
        oTN.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Creo la testa a bottone
    ''' </summary>
    Public Sub CreaTestaBottone(ByVal parent As Object, ByVal dblDMax As Double, ByVal dblDMin As Double, ByVal dblH As Double)

        Dim oHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim oTN = oHistory.Shapes(EyeShapeTypes.triTurnShape).Add

        Call InitializeSizebox(oTN, dblDMax, dblDMax, dblH)
        Call SetShapeAnchorPosition(oTN, dblDMax / 2, dblDMax / 2, 0)
        Call SetShapePosition(oTN, 0, 0, 0)

        oTN.Name = "Head"

        'aggiungo il profilo ritorta
        Dim oProfile = oTN.Components(EyeShapeComponentTypes.triProfile).Item(1)

        Dim oP1 = oProfile.Profile

        Call SetShapePosition(oP1, dblDMax / 2, dblDMax / 2, 0)

        Dim oPath = oP1.Components(EyeShapeComponentTypes.triPath).Add

        ' The ratio is derived from the head height and the maximum radius and shapes the arc that
        ' closes the outer side.
        Dim dblEllipticalRatio As Double = GetEllipticalRatio(dblH, dblDMax / 2)

        oPath.SetStartPoint(0, 0)
        oPath.AddLineTo(0, dblH)
        ' The flat top reaches only DMin/2; the arc then drops from (DMin/2, H) to the full radius
        ' DMax/2 at the base.
        oPath.AddLineTo(dblDMin / 2, dblH)
        oPath.AddArcTo(dblDMax / 2, 0, dblEllipticalRatio)
        oPath.AddLineTo(0, 0)

        Dim oSweep = oTN.Components(EyeShapeComponentTypes.triSweep).Item(1)
        oSweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        oTN.Update()
        oTN.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Creo la testa a cilindrica smussata
    ''' </summary>
    Public Sub CreaTestaCilindrica1(ByVal parent As Object, ByVal dblD As Double, ByVal dblH As Double, ByVal dRound As Double)

        ' 5 degrees converted to radians, about 0.0873.
        Const dblAngolo As Double = 5 / 360 * 2 * PI

        Dim dblx1 As Double = dblD / 2 * Cos(dblAngolo)
        ' Inward step of the side at the top: for D = 10, 5 × sin 5° ≈ 0.436, so the top radius is
        ' about 4.564 against 5 at the base.
        Dim dblh1 As Double = dblD / 2 * Sin(dblAngolo)

        Dim oHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim oTN = oHistory.Shapes(EyeShapeTypes.triTurnShape).Add

        Call InitializeSizebox(oTN, dblD, dblD, dblH)
        Call SetShapeAnchorPosition(oTN, dblD / 2, dblD / 2, 0)
        Call SetShapePosition(oTN, 0, 0, 0)

        oTN.Name = "Head"

        'aggiungo il profilo ritorta
        Dim oProfile = oTN.Components(EyeShapeComponentTypes.triProfile).Item(1)

        Dim oP1 = oProfile.Profile

        Call SetShapePosition(oP1, dblD / 2, dblD / 2, 0)

        Dim oPath = oP1.Components(EyeShapeComponentTypes.triPath).Add

        ' Path order here is base, tapered side, top, then down the axis.
        oPath.SetStartPoint(0, 0)
        oPath.AddLineTo(dblD / 2, 0)
        oPath.AddLineTo(dblD / 2 - dblh1, dblH)
        oPath.AddLineTo(0, dblH)
        oPath.AddLineTo(0, 0)
        If dRound > 0 Then
            oPath.AddFilletAt(3, dRound)
        End If

        Dim oSweep = oTN.Components(EyeShapeComponentTypes.triSweep).Item(1)
        oSweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        oTN.Update()
        oTN.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Creo la testa cilindrica con calotta sferica
    ''' </summary>
    Public Sub CreaTestaCilindricaCalotta(ByVal parent As Object, ByVal dblDGambo As Double, ByVal dblDTesta As Double, ByVal dblHCalotta As Double, _
                                          ByVal dblHTesta As Double, ByVal dblRadiusST As Double)

        ' dblx stays 0 with no under-head radius; otherwise it is the radius plus 0.09, e.g. 0.5
        ' gives 0.59, and becomes the height of a shank stub below the head.
        Dim dblx As Double
        If dblRadiusST > 0 Then
            dblx = dblRadiusST + 0.09
        End If

        Dim oHistory = parent.Components(EyeShapeComponentTypes.triHistory).Item(1)

        Dim oTN = oHistory.Shapes(EyeShapeTypes.triTurnShape).Add

        Call InitializeSizebox(oTN, dblDTesta, dblDTesta, dblHTesta + dblHCalotta)
        ' The anchor height is the top of the stub, where the head itself starts.
        Call SetShapeAnchorPosition(oTN, dblDTesta / 2, dblDTesta / 2, dblx)
        Call SetShapePosition(oTN, 0, 0, 0)

        oTN.Name = "Head"

        Dim oProfile = oTN.Components(EyeShapeComponentTypes.triProfile).Item(1)

        Dim oP1 = oProfile.Profile

        Call SetShapePosition(oP1, dblDTesta / 2, dblDTesta / 2, 0)

        Dim oPath = oP1.Components(EyeShapeComponentTypes.triPath).Add

        Dim dblEllRat As Double = GetEllipticalRatio(dblHCalotta, dblDTesta / 2)

        oPath.SetStartPoint(0, 0)
        ' Shank radius up to dblx, step out to the head radius, rise dblHTesta, then arc back to
        ' the axis at the top of the cap.
        oPath.AddLineTo(dblDGambo / 2, 0)
        oPath.AddLineTo(dblDGambo / 2, dblx)
        oPath.AddLineTo(dblDTesta / 2, dblx)
        oPath.AddLineTo(dblDTesta / 2, dblx + dblHTesta)
        ' The ratio is negated, unlike the button head, and the arc ends on the axis at dblx +
        ' dblHTesta + dblHCalotta.
        oPath.AddArcTo(0, dblx + dblHTesta + dblHCalotta, -dblEllRat)
        oPath.AddLineTo(0, 0)
        ' The stub height dblx is 0.09 longer than this fillet radius.
        If dblRadiusST > 0 Then
            oPath.AddFilletAt(3, dblRadiusST)
        End If

        Dim oSweep = oTN.Components(EyeShapeComponentTypes.triSweep).Item(1)
        oSweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles

        oTN.Update()
        oTN.ResetSizeBox()

    End Sub

End Module
