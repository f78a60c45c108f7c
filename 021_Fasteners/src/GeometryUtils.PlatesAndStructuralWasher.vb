' Builds IronCAD solids for fastener accessories by adding shapes to the first history component
' of a parent part: a plate with a sloped top, relief grooves and a chamfered recess, and a turned
' structural washer. Each builder adds a shape, sizes and places it, opens its profile, draws a
' closed path in profile coordinates, sets sweep variables, resets the surface finish, then calls
' Update and ResetSizeBox. creaPiastrina calls creaForoPiastrina last, so the recess is subtracted
' from the finished plate body. Inputs are used as given, with no range checks.
Partial Friend Module GeometryUtils

#Region "CREA PIASTRINE"
    ''' <summary>
    ''' Builds the plate as an extrude of a side profile dblLato1 wide, dblSpess1 high at -X and
    ''' dblSpess2 at +X, extruded dblLato2, then cuts the recess.
    ''' </summary>
    Public Sub creaPiastrina(ByVal parent As Object, ByVal dblLato1 As Double, ByVal dblLato2 As Double, ByVal dblSpess1 As Double, ByVal dblSpess2 As Double, ByVal dblDiam As Double, ByVal dblSmusso As Double, ByVal dblScavo As Double, ByVal bUPN As Boolean)
        Dim dblInterasseFori As Double
        Dim objHistory As Object
        Dim objBody As Object
        Dim objProfile As Object
        Dim objPath As Object
        Dim objSweep As Object
        Dim objSweepComp As Object
        Dim oIcPos As New ICAOCommon.ICPosition
        ' Groove offset: half of what is left of the half-width after the hole radius plus
        ' chamfer; e.g. dblLato1=100, dblDiam=20, dblSmusso=2 gives (50-12)/2 = 19.
        dblInterasseFori = dblLato1 / 2 - (dblDiam / 2 + dblSmusso)
        dblInterasseFori = dblInterasseFori / 2

        'creo il corpo della piastrina
        objHistory = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        objBody = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triExtrudeShape).Add
        InitializeSizebox(objBody, dblLato1, dblLato2, dblSpess1)
        SetShapeAnchorPosition(objBody, 0, -dblLato2 / 2, 0)
        SetShapePosition(objBody, 0, 0, 0)
        objBody.Name = "Body"
        objSweepComp = objBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objSweepComp.Profile
        SetShapePosition(objProfile, 0, 0, 0)


        'ruoto il profilo per mettersi davanti a laminazione
        oIcPos.Shape = objProfile
        oIcPos.PosX = 0
        oIcPos.PosY = 0
        oIcPos.PosZ = 0
        oIcPos.RotX = 1
        oIcPos.RotY = 0
        oIcPos.RotZ = 0
        ' A 90° turn about X stands the profile up, so the extrusion runs along the Y axis that
        ' the anchor above is offset on by half of dblLato2.
        oIcPos.RotAngle = 90
        oIcPos.SetShapePosition()
        oIcPos = Nothing


        objPath = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ' The path runs up the -X edge, along the sloped top, down the +X edge, then back leftward
        ' along the bottom.
        objPath.SetStartPoint(-dblLato1 / 2, 0)
        objPath.AddLineTo(-dblLato1 / 2, dblSpess1)
        objPath.AddLineTo(dblLato1 / 2, dblSpess2)
        objPath.AddLineTo(dblLato1 / 2, 0)
        'se è un upn mi restringo all'ala lato++
        If bUPN Then
            ' UPN case: a square notch dblScavo wide and deep, whose inner edge sits
            ' dblInterasseFori in from the +X edge.
            objPath.AddLineTo(dblLato1 / 2 - dblInterasseFori + dblScavo, 0)
            objPath.AddLineTo(dblLato1 / 2 - dblInterasseFori + dblScavo, dblScavo)
            objPath.AddLineTo(dblLato1 / 2 - dblInterasseFori, dblScavo)
            objPath.AddLineTo(dblLato1 / 2 - dblInterasseFori, 0)
        End If
        ' This notch is always drawn: the mirror of the UPN notch, with its inner edge
        ' dblInterasseFori in from the -X edge.
        objPath.AddLineTo(-dblLato1 / 2 + dblInterasseFori, 0)
        objPath.AddLineTo(-dblLato1 / 2 + dblInterasseFori, dblScavo)
        objPath.AddLineTo(-dblLato1 / 2 + dblInterasseFori - dblScavo, dblScavo)
        objPath.AddLineTo(-dblLato1 / 2 + dblInterasseFori - dblScavo, 0)
        objPath.AddLineTo(-dblLato1 / 2, 0)

        ' Rounds the path vertex at index 3 with a radius of 80% of the +X thickness.
        objPath.AddFilletAt(3, dblSpess2 * 0.8)

        objSweep = objBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        objSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ' Extrusion length equals dblLato2, the same depth given to the size box.
        objSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triExtrudeDistUp).Value = dblLato2

        ResetSurfaceFinish(parent)
        objBody.Update()
        objBody.ResetSizeBox()
        'creo i fori delle piastrine
        creaForoPiastrina(parent, dblDiam, dblSmusso, dblSpess1)
    End Sub
    ''' <summary>
    ''' Adds a turned shape set to subtract, giving a hole of diameter dblDiam and depth dblProf
    ''' with a dblSmusso entry chamfer, centred on the origin.
    ''' </summary>
    Private Sub creaForoPiastrina(ByVal parent As Object, ByVal dblDiam As Double, ByVal dblSmusso As Double, ByVal dblProf As Double)

        Dim objHistory As Object
        Dim objProfile As Object
        Dim objRecess As Object
        Dim objPath As Object
        Dim objSweep As Object

        objHistory = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        objRecess = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(objRecess, dblDiam / 2 + dblSmusso, dblDiam / 2 + dblSmusso, dblProf)
        SetShapeAnchorPosition(objRecess, 0, 0, 0)
        SetShapePosition(objRecess, 0, 0, 0)

        objSweep = objRecess.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        objSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triOperationType).value = IronCADCOMInterop.EyeShapeOperationTypes.triSubtract
        objSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        objRecess.Name = "Recess"
        objProfile = objRecess.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objProfile.Profile
        SetShapePosition(objProfile, 0, 0, 0)
        objPath = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ' Half-section on the -X side of the axis: a 45° chamfer from radius dblDiam/2+dblSmusso
        ' down to dblDiam/2, then straight to depth, closed along the axis.
        objPath.SetStartPoint(-(dblDiam / 2 + dblSmusso), 0)
        objPath.AddLineTo(-dblDiam / 2, dblSmusso)
        objPath.AddLineTo(-dblDiam / 2, dblProf)
        objPath.AddLineTo(0, dblProf)
        objPath.AddLineTo(0, 0)
        objPath.AddLineTo(-(dblDiam / 2 + dblSmusso), 0)
        objRecess.Update()
        objRecess.ResetSizeBox()

    End Sub

#End Region

    ''' <summary>
    ''' Builds a turned washer with inner diameter dblD1, outer dblD2 and thickness dblS, with
    ''' either chamfered edges or a rounded underside.
    ''' </summary>
    Public Sub CreaRosettaCarpenteria(ByVal parent As Object, ByVal dblD2 As Double, ByVal dblD1 As Double, ByVal dblS As Double, ByVal dblC As Double, ByVal dblF As Double, ByVal dAngChamfer As Double, ByVal dRound As Double)
        Dim objHistory As Object
        Dim objBody As Object
        Dim objSweep As Object
        Dim objProfile As Object
        Dim objPath As Object
        Dim dChamferDrop As Double

        objHistory = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        objBody = objHistory.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(objBody, dblD2 / 2, dblD2 / 2, dblS)
        SetShapeAnchorPosition(objBody, 0, 0, 0)
        SetShapePosition(objBody, 0, 0, 0)
        objSweep = objBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)
        objSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles
        objBody.Name = "Body"
        objProfile = objBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        objProfile = objProfile.Profile
        SetShapePosition(objProfile, 0, 0, 0)

        ' Vertical drop of the inner chamfer from its horizontal width dblC and the included
        ' angle; e.g. 90° gives tan 45° = 1, so the drop equals dblC, while 120° gives about
        ' 0.577·dblC.
        dChamferDrop = dblC * Math.Tan((90 - dAngChamfer / 2) * Math.PI / 180)

        ' With no rounding, dblF cuts a 45° chamfer on the top outer corner and dblC with
        ' dChamferDrop cut the top inner corner.
        If dRound = 0 Then
            objPath = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
            objPath.SetStartPoint(dblD1 / 2, 0)
            objPath.AddLineTo(dblD2 / 2, 0)
            objPath.AddLineTo(dblD2 / 2, dblS - dblF)
            objPath.AddLineTo(dblD2 / 2 - dblF, dblS)
            objPath.AddLineTo(dblD1 / 2 + dblC, dblS)
            objPath.AddLineTo(dblD1 / 2, dblS - dChamferDrop)
            objPath.AddLineTo(dblD1 / 2, 0)
        Else
            Dim ac As Double
            Dim de As Double
            Dim gh As Double
            Dim feBulge As Double


            ' Half the chord from the inner bottom corner to the foot of the outer chamfer, used
            ' with dRound as the radius to find the arc height.
            ac = GetPointDistance(dblD1 / 2, 0, 0, dblD2 / 2, dblS - dblF, 0)
            ac = ac / 2
            de = dRound
            ' dRound must be at least the half-chord or the root is NaN. Example: dblD1=20,
            ' dblD2=40, dblS=4, dblF=1 gives a chord of about 10.44 and a half-chord of 5.22. With
            ' dRound=10, gh is about 8.53, the height is 1.47 and feBulge is about 0.141.
            gh = Math.Sqrt(de * de - ac * ac)
            feBulge = de - gh
            feBulge = feBulge / (ac * 2)


            objPath = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
            objPath.SetStartPoint(dblD1 / 2, 0)
            ' The negative bulge sets which side of the chord the arc bows to. This branch ignores
            ' dblC and dAngChamfer, and the outer corner stays square.
            objPath.AddArcTo(dblD2 / 2, dblS - dblF, -feBulge)
            objPath.AddLineTo(dblD2 / 2, dblS)
            objPath.AddLineTo(dblD1 / 2, dblS)
            objPath.AddLineTo(dblD1 / 2, 0)
        End If

        ResetSurfaceFinish(parent)
        objBody.Update()
        objBody.ResetSizeBox()


    End Sub

End Module
