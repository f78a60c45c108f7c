' Builds the domed cap of a cap nut as an IronCAD turn (revolved) shape inside the parent's first
' history, in three styles: a flat cap with an inner cavity, a spherical cap with a bored hole,
' and a solid added-on dome. Each routine adds a turn shape, sizes and anchors it, and traces one
' closed profile in radius-versus-height coordinates, with the axis at radius zero. It then turns
' off edit handles and rebuilds the shape. Only the flat style passes the finished body on to
' reshapeCalottaPiana.
Imports IronCAD
Imports IronCAD.Routines
Imports System.Runtime.InteropServices
Imports System.Math
Imports Fasteners.Main.Constants

Partial Module GeometryUtils


    Public Sub creaCalottaPiana(ByVal parent As Object, ByVal dblD As Double, ByVal dblH As Double, _
                            ByVal dblDCalotta As Double, ByVal dblDIntCalotta As Double, _
                            ByVal dblHCalotta As Double, ByVal dblHIntCalotta As Double, _
                            ByVal dblR As Double, ByVal dblR1 As Double)

        Dim hist As Object
        ' Item(1) takes the first history of the parent, so the parent must already own one; the
        ' new body is appended to it.
        hist = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        Dim tmpBody As Object
        Dim tmpBody_Profile As Object
        Dim tmpBody_Path As Object

        'Creo la calotta
        tmpBody = hist.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(tmpBody, dblD / 2, dblD / 2, dblHCalotta)
        ' The anchor sits H below the shape origin while the shape is placed at the parent origin;
        ' every routine here opens with these steps.
        SetShapeAnchorPosition(tmpBody, 0, 0, -dblH)
        SetShapePosition(tmpBody, 0, 0, 0)
        tmpBody.Name = "Body"

        tmpBody_Profile = tmpBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        SetShapePosition(tmpBody_Profile.Profile, 0, 0, 0)

        tmpBody_Path = tmpBody_Profile.Profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        ' The profile starts below zero by the radial wall thickness (DCalotta - DIntCalotta)/2;
        ' with DCalotta 20 and DIntCalotta 16 the bottom edge lies at -2. The inner side runs down
        ' the axis to HIntCalotta and then out to radius DIntCalotta/2, leaving a cavity open at
        ' the bottom.
        tmpBody_Path.SetStartPoint(dblD / 2 + dblR, -(dblDCalotta - dblDIntCalotta) / 2)
        tmpBody_Path.AddLineTo(dblD / 2 + dblR, 0)
        tmpBody_Path.AddLineTo(dblDCalotta / 2, 0)
        tmpBody_Path.AddLineTo(dblDCalotta / 2, dblHCalotta)
        tmpBody_Path.AddLineTo(0, dblHCalotta)
        tmpBody_Path.AddLineTo(0, dblHIntCalotta)
        tmpBody_Path.AddLineTo(dblDIntCalotta / 2, dblHIntCalotta)
        tmpBody_Path.AddLineTo(dblDIntCalotta / 2, -(dblDCalotta - dblDIntCalotta) / 2)
        tmpBody_Path.AddLineTo(dblD / 2 + dblR, -(dblDCalotta - dblDIntCalotta) / 2)

        ' Two path positions are rounded with radius R and a third with R1.
        tmpBody_Path.AddFilletAt(3, dblR)
        tmpBody_Path.AddFilletAt(5, dblR)
        tmpBody_Path.AddFilletAt(9, dblR1)

        tmpBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        tmpBody.Update()
        ' The size box is reset only after Update has regenerated the solid, so it follows the new
        ' geometry.
        tmpBody.ResetSizeBox()

        ' The height passed on is H less the same wall thickness the profile reaches below zero,
        ' so H 12 with a wall of 2 gives 10.
        reshapeCalottaPiana(parent, dblD, dblR, dblH - (dblDCalotta - dblDIntCalotta) / 2, dblHCalotta)

    End Sub

    Public Sub creaCalottaSferica(ByVal parent As Object, ByVal dblD As Double, ByVal dblDForo As Double, ByVal dblH As Double, _
                            ByVal dblDCalotta As Double, _
                            ByVal dblHCalotta As Double, ByVal dblHIntCalotta As Double, _
                            ByVal dblR As Double, ByVal dblV As Double)

        Dim hist As Object
        hist = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        Dim tmpBody As Object
        Dim tmpBody_Profile As Object
        Dim tmpBody_Path As Object

        'Creo la calotta
        tmpBody = hist.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(tmpBody, dblD / 2, dblD / 2, dblHCalotta)
        SetShapeAnchorPosition(tmpBody, 0, 0, -dblH)
        SetShapePosition(tmpBody, 0, 0, 0)
        tmpBody.Name = "Body"

        tmpBody_Profile = tmpBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        SetShapePosition(tmpBody_Profile.Profile, 0, 0, 0)

        ' The arc ratio is taken from R against the outer radius D/2, and its negated value is
        ' passed to AddArcTo.
        Dim dblK_R As Double = GetEllipticalRatio(dblR, dblD / 2)
        ' Half a millimetre in page units widens the bore, so DForo 10 puts the inner wall at
        ' radius 5 plus that clearance.
        Dim dblA As Double = MMToPageUnits(parent.page, 0.5)

        tmpBody_Path = tmpBody_Profile.Profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        tmpBody_Path.SetStartPoint(dblD / 2, 0)
        tmpBody_Path.AddLineTo(dblD / 2, dblHIntCalotta)

        tmpBody_Path.AddArcTo(0, dblHCalotta, -dblK_R)
        ' From the axis at height V the profile slants out to the bore at HIntCalotta, giving the
        ' hole a conical top, and then drops straight to zero.
        tmpBody_Path.AddLineTo(0, dblV)
        tmpBody_Path.AddLineTo(dblDForo / 2 + dblA, dblHIntCalotta)
        tmpBody_Path.AddLineTo(dblDForo / 2 + dblA, 0)
        tmpBody_Path.AddLineTo(dblD / 2, 0)

        tmpBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        ' Unlike the flat cap, no reshape call follows.
        tmpBody.Update()
        tmpBody.ResetSizeBox()

    End Sub

    Public Sub creaCalottaRiportata(ByVal parent As Object, ByVal dblD As Double, _
                                ByVal dblH As Double, ByVal dblDCalotta As Double, _
                                ByVal dblHCalotta As Double, ByVal dblHIntCalotta As Double, _
                                ByVal dblR As Double)

        Dim hist As Object
        hist = parent.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1)

        Dim tmpBody As Object
        Dim tmpBody_Profile As Object
        Dim tmpBody_Path As Object

        'Creo la calotta
        tmpBody = hist.Shapes(IronCADCOMInterop.EyeShapeTypes.triTurnShape).Add
        InitializeSizebox(tmpBody, dblD / 2, dblD / 2, dblHCalotta)
        SetShapeAnchorPosition(tmpBody, 0, 0, -dblH)
        SetShapePosition(tmpBody, 0, 0, 0)
        tmpBody.Name = "Body"

        tmpBody_Profile = tmpBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triProfile).Item(1)
        SetShapePosition(tmpBody_Profile.Profile, 0, 0, 0)

        ' The ratio uses the dome radius DCalotta/2 because the arc starts from the step in at
        ' that radius, not from the outer wall.
        Dim dblK As Double = GetEllipticalRatio(dblR, dblDCalotta / 2)

        tmpBody_Path = tmpBody_Profile.Profile.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPath).Add
        tmpBody_Path.SetStartPoint(dblD / 2, 0)
        tmpBody_Path.AddLineTo(dblD / 2, dblHIntCalotta)
        tmpBody_Path.AddLineTo(dblDCalotta / 2, dblHIntCalotta)
        tmpBody_Path.AddArcTo(0, dblHCalotta, -dblK)
        ' Returning along the axis to zero closes the profile without a hole, so the revolve is
        ' solid.
        tmpBody_Path.AddLineTo(0, 0)
        tmpBody_Path.AddLineTo(dblD / 2, 0)

        tmpBody.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1).Variable(IronCADCOMInterop.EyeSolidComponentVariables.triActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.triNoEditHandles

        tmpBody.Update()
        tmpBody.ResetSizeBox()

    End Sub


End Module
