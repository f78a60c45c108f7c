' Builds fastener geometry in IronCAD through late-bound COM objects: a threaded rod as a revolved
' half-section carrying a thread surface finish, and a hexagon head made of shapes added to a
' parent part's history. CreaTestaEsagonale drives the head. It optionally adds a round collar at
' the base, stacks the hexagon extrusion on top of it, and then calls ReshapeTesta to subtract a
' revolved ring from the hexagon corners. Each shape is configured and has its profile drawn, then
' is finished with Update followed by ResetSizeBox.
Imports System.Math
Imports IronCADCOMInterop.EyeShapeComponentTypes
Imports IronCADCOMInterop.EyeShapeTypes
Imports IronCADCOMInterop.EyeSolidComponentVariables
Imports IronCADCOMInterop.EyeActivatedEditHandles
Imports IronCADCOMInterop.EyeSizeboxComponentVariables
Imports IronCADCOMInterop.EyeSizeboxDisplayTypes
Imports IronCADCOMInterop.EyeShapeOperationTypes
Partial Module GeometryUtils


#Region "Spara Cilindro Filettato"

    ''' <summary>
    ''' Rebuilds an existing spin shape as a rod of diameter diam and length lung, with both ends
    ''' chamfered by half the thread pitch.
    ''' </summary>
    Public Sub UpdateBarraFilettata(ByVal objSpin As Object, _
                                    ByVal diam As Double, _
                                    ByVal lung As Double, _
                                    ByVal passoFiletto As Double)


        '---setup base
        Call InitializeSizebox(objSpin, diam, diam, lung)
        Call SetShapeAnchorPosition(objSpin, _
                                    diam / 2, _
                                    diam / 2, _
                                    lung)
        Call SetShapePosition(objSpin, 0, 0, 0)
        objSpin.Name = "Body"


        ' Every existing path is removed before redrawing. The loop runs Count times and always
        ' takes Item(1), so the shrinking collection is emptied without index shifting.
        Dim profile = objSpin.Components(triProfile).Item(1).Profile
        Dim ProfilePath
        If profile.Components(triPath).Count > 0 Then
            For i As Integer = profile.Components(triPath).Count To 1 Step -1
                ProfilePath = profile.Components(triPath).Item(1)
                profile.Components(triPath).Remove(ProfilePath)
            Next
        End If

        ' Moves the sketch origin onto the rod axis, so the profile below uses x as the radius and
        ' y as the axial position.
        Call SetShapePosition(profile, diam / 2, diam / 2, 0)
        '--disegna il profilo
        ProfilePath = profile.Components(triPath).Add
        Call ProfilePath.SetStartPoint(0, 0)
        ' Draws a closed half-section that is revolved around the axis. With diam 10 and pitch
        ' 1.5, the points run (0,0), (4.25,0), (5,0.75), (5,lung-0.75), (4.25,lung), (0,lung) and
        ' close back at the origin.
        Call ProfilePath.AddLineTo(((diam - passoFiletto) / 2), 0)

        Call ProfilePath.AddLineTo(((diam / 2)), (passoFiletto / 2))
        Call ProfilePath.AddLineTo(((diam / 2)), (lung - (passoFiletto / 2)))
        Call ProfilePath.AddLineTo(((diam - passoFiletto) / 2), lung)
        Call ProfilePath.AddLineTo(0, lung)
        Call ProfilePath.AddLineTo(0, 0)

        ' The finish is located at the rod radius in both x and y, because the section is round,
        ' and at mid-length. These values are converted with PageUnitsToCent before use.
        Dim xPage = PageUnitsToCent(objSpin.page, diam / 2)
        Dim yPage = xPage
        Dim lungPage = PageUnitsToCent(objSpin.page, lung / 2)
        ' Any previous finish is cleared first, so repeated updates do not stack thread finishes.
        Call ResetSurfaceFinish(objSpin)
        Call SetSurfaceFinishThread(objSpin, xPage, yPage, lungPage, diam, passoFiletto)

        Dim sweep = objSpin.Components(triSweep).Item(1)
        sweep.Variable(triActivatedEditHandles).Value = triNoEditHandles

        Dim sizebox = objSpin.Components(triSizeBox).Item(1)
        ' The height handles stay visible, so lung remains editable from the sizebox while the
        ' sweep handles are switched off.
        sizebox.Variable(triHideHeightHandles).Value = 0
        sizebox.Variable(triDisplayType).Value = triHandles

        Call objSpin.Update
        Call objSpin.ResetSizeBox()


    End Sub

#End Region

#Region "Creazione Testa"

    Public Sub CreaTestaEsagonale( _
                                ByVal parent As Object, _
                                ByVal dblD As Double, _
                                ByVal dblH As Double, _
                                ByVal dblHC As Double _
                                )

        ' A collar of height dblHC is built only when dblHC is positive. The hexagon is then
        ' raised by that height, so with zero the head starts at z=0.
        If dblHC > 0 Then 'creo testa dritta 20120307
            CreaCollarino(parent, dblD, dblHC) 'collare 
        End If

        Dim histInt = parent.Components(triHistory).Item(1)
        Dim extShp = histInt.Shapes(triExtrudeShape).Add
        Call InitializeSizebox(extShp, dblD / 2, dblD / 2, dblH)
        Call SetShapePosition(extShp, 0, 0, dblHC)
        Call SetShapeAnchorPosition(extShp, 0, 0, 0)
        extShp.Name = "Head"
        Dim profile = extShp.Components(triProfile).Item(1)
        Dim theProfile = profile.Profile



        Call SetShapePosition(theProfile, 0, 0, 0)
        Dim theLine = theProfile.Components(triPath).Add
        ' Computes the circumradius of a regular hexagon whose flats lie at x = ±dblD/2, so dblD
        ' is the width across flats. With dblD 10 it gives 5.774, and vertices fall at (5, 2.887)
        ' and (0, 5.774).
        Dim apoteme As Double = (dblD / 2) / Cos(PI / 6)
        Call theLine.SetStartPoint(dblD / 2, apoteme / 2)
        Call theLine.AddLineTo(0, apoteme)
        Call theLine.AddLineTo(-dblD / 2, apoteme / 2)
        Call theLine.AddLineTo(-dblD / 2, -apoteme / 2)
        Call theLine.AddLineTo(0, -apoteme)
        Call theLine.AddLineTo(dblD / 2, -apoteme / 2)
        Call theLine.AddLineTo(dblD / 2, apoteme / 2)


        Dim sweep = extShp.Components(triSweep).Item(1)
        sweep.Variable(triActivatedEditHandles).Value = triNoEditHandles

        Call extShp.Update
        Call extShp.ResetSizeBox()
        ' bottom is False here, so the trimming ring lies on the positive-y side of its sketch.
        Call ReshapeTesta(parent, dblD, dblH, dblHC, False) 'testa raccordata + tronco


    End Sub


    ''' <summary>
    ''' Extrudes a full circle of diameter dblD and height dblH at z=0 under the hexagon.
    ''' </summary>
    Private Sub CreaCollarino(ByVal parent As Object, _
                                   ByVal dblD As Double, _
                                   ByVal dblH As Double)


        Dim histInt = parent.Components(triHistory).Item(1)
        Dim extShp = histInt.Shapes(triExtrudeShape).Add
        Call InitializeSizebox(extShp, dblD / 2, dblD / 2, dblH)
        Call SetShapePosition(extShp, 0, 0, 0)
        Call SetShapeAnchorPosition(extShp, 0, 0, 0)
        extShp.Name = "Head Struct"
        Dim profile = extShp.Components(triProfile).Item(1)
        Dim theProfile = profile.Profile
        Call SetShapePosition(theProfile, 0, 0, 0)

        Dim theLine = theProfile.Components(triPath).Add
        Call theLine.SetStartPoint(0, 0)
        Call theLine.AddEllipse(0, 0, dblD / 2)


        Dim sweep = extShp.Components(triSweep).Item(1)
        sweep.Variable(triActivatedEditHandles).Value = triNoEditHandles

        Call extShp.Update
        Call extShp.ResetSizeBox()

    End Sub

    ''' <summary>
    ''' Subtracts a revolved quadrilateral that starts at radius dblD/2 and reaches past the hexagon
    ''' corners, cutting them with a 30° slope. With dblD 10, r is 1, L is 0.866 and SR is 0.5. The
    ''' profile is then (5,0), (5.866,-0.5), (6.116,-0.5), (6.116,0.125), (5,0.125), reaching beyond
    ''' the 5.774 corner radius.
    ''' </summary>
    Private Sub ReshapeTesta(ByVal parent As Object, _
                             ByVal dblD As Double, _
                             ByVal dblH As Double, _
                             ByVal dblHC As Double, _
                             ByVal bottom As Boolean)


        Dim r As Double = dblD / 10
        Dim histInt = parent.Components(triHistory).Item(1)
        Dim extShp = histInt.Shapes(triTurnShape).Add
        Call InitializeSizebox(extShp, r, r, r)
        ' The anchor offset uses the combined collar and head height, so the cut's axial placement
        ' follows both dimensions.
        Call SetShapeAnchorPosition(extShp, 0, 0, -(dblH + dblHC))
        Call SetShapePosition(extShp, 0, 0, 0)
        Dim sweep = extShp.Components(triSweep).Item(1)
        sweep.Variable(triOperationType).value = triSubtract
        sweep.Variable(triActivatedEditHandles).Value = triNoEditHandles
        extShp.Name = "Head Reshape"
        Dim profile = extShp.Components(triProfile).Item(1)
        Dim theProfile = profile.Profile

        Call SetShapePosition(theProfile, 0, 0, 0)

        Dim L As Double = r * Cos(PI / 6)
        Dim SR As Double = r * Sin(PI / 6)
        Dim mult As Double
        ' mult mirrors the profile across the sketch x-axis, so bottom True places the cut on the
        ' opposite side.
        If bottom = True Then mult = -1 Else mult = 1
        Dim theLine = theProfile.Components(triPath).Add
        Call theLine.SetStartPoint(dblD / 2, 0)
        Call theLine.AddLineTo(dblD / 2 + L, -SR * mult)
        Call theLine.AddLineTo(dblD / 2 + L + r / 4, -SR * mult)
        Call theLine.AddLineTo(dblD / 2 + L + r / 4, r / 8 * mult)
        Call theLine.AddLineTo(dblD / 2, r / 8 * mult)
        Call theLine.AddLineTo(dblD / 2, 0)


        Call extShp.Update
        Call extShp.ResetSizeBox()

    End Sub

#End Region


End Module
