Imports System.Math
Imports IronCADCOMInterop
Imports interop.ICApiIronCAD

Partial Module GeometryUtils

    Public Sub creaAnello(parent As Object, dblDiam As Double, dblForo As Double, dblHPosAnello As Double, dblAltAnello As Double)

        ' New shapes are added to the first history component of the parent.
        Dim shHist As Object = parent.Components(EyeShapeComponentTypes.triHistory)(1)

        ' creo la sizebox esterna del cilindro
        Dim shAnello As Object = shHist.shapes(EyeShapeTypes.triExtrudeShape).add
        ' The sizebox has radius dblDiam/2 and height dblAltAnello; the anchor is then offset by
        ' -dblHPosAnello so the ring sits at that height.
        Utils.InitializeSizebox(shAnello, dblDiam / 2, dblDiam / 2, dblAltAnello)

        ' setto la posizione dell'anchor variable
        Utils.SetShapeAnchorPosition(shAnello, 0, 0, -dblHPosAnello) ' la mia sizebox è alta sull'X -altrimenti setglobalAnchorPosition
        ' setto la posizione
        Utils.SetShapePosition(shAnello, 0, 0, 0)

        shAnello.Name = "Ring"

        Dim shCompExt As Object = shAnello.components(EyeShapeComponentTypes.triProfile)(1)
        ' imposto il percorso esterno del cilindro
        Dim shProfExt As Object = shCompExt.Profile
        Utils.SetShapePosition(shProfExt, 0, 0, 0)
        Dim shPath As Object = shProfExt.components(EyeShapeComponentTypes.triPath).add

        shPath.SetStartPoint(0, 0)
        ' Both circles sit on the same profile, so the extrusion fills the annulus between radii
        ' dblDiam/2 and dblForo/2.
        shPath.AddEllipse(0, 0, dblDiam / 2)

        ' imposto il percorso interno 
        shPath = shProfExt.components(EyeShapeComponentTypes.triPath).add

        shPath.SetStartPoint(0, 0)
        shPath.AddEllipse(0, 0, dblForo / 2)

        Dim shSweep = shAnello.components(EyeShapeComponentTypes.triSweep)(1)
        ' Removing edit handles keeps the ring from being dragged or resized by hand, so the sizes
        ' set here stay fixed.
        shSweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles ' tolgo le manine per toccarlo


        shAnello.Update()

        shAnello.ResetSizeBox()

        ' Any failure in the update or the colouring is swallowed. The ring already exists, so it
        ' stays, possibly uncoloured.
        Try


            parent.update()

            '
            '**********************************************************************
            '
            '       colora con un colore le facce del corpo
            '
            '**********************************************************************
            '
            ' trasformo lo Shape selected nell'elemento ICad che gli corrisponde 
            Dim shapeICADel As IZElement = Utils.XformShapeToIZElement(parent)
            '
            ' dichiaro un database elemento
            Dim IDb As IZPart = shapeICADel
            ' prendo il corpo
            Dim body As IZBody = IDb.GetBody(True)
            'piglio la lista delle face ids
            Dim faceIds As Object = body.GetFaceIds()
            'dichiaro un oggetto body face
            For ii As Integer = 0 To faceIds.length - 1
                ' The same body object is queried through its face interface.
                Dim bFace As IZBodyFace = body
                ' Every face of the parent's body is recoloured, not just the ring's faces.
                Dim finish As IZSurfaceFinish = bFace.GetSurfaceFinish(faceIds(ii), True)
                'cambio del colore
                finish.Color = RGB(30, 30, 255)
            Next

            ' Commits the colour changes to the part.
            IDb.Update()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub ReshapeEsagonale(parent As Object, dblD As Double, dblH As Double, bottom As Boolean)

        '
        '   usato per modificare la   testa
        '

        '
        ' devo creare un componente triSweep per modificare la forzma dell'esagono
        '

        Dim dblOffset As Double = dblD / 10
        Dim shpHist As Object = parent.Components(EyeShapeComponentTypes.triHistory)(1)

        ' ora devo aggiungere uno shape al suo interno
        Dim shp As Object = shpHist.Shapes(EyeShapeTypes.triTurnShape).Add

        Utils.InitializeSizebox(shp, dblOffset, dblOffset, dblOffset)

            '
            ' posiziono l'ANCHOR VARIABLE sopra la parte piana del cilindro dove lo devo inserire
            '
        Utils.SetShapeAnchorPosition(shp, 0, 0, -dblH)

            '
            '*************************************************************************************
            '
            '       dichiaro lo shape e le sue componenti
            '
            '*************************************************************************************
            '

            Utils.SetShapePosition(shp, 0, 0, 0)
            Dim sweepComp As Object = shp.components(EyeShapeComponentTypes.triSweep)(1)
            ' Subtract makes the turn cut into the parent instead of adding material.
            sweepComp.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
        sweepComp.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles ' tolgo le manine per toccarlo


        shp.Name = "Head Reshape"


            ' dichiaro la turn e prendo il suo profilo di taglio in modo da modificarlo
            Dim shaContainer = shp.Components(EyeShapeComponentTypes.triProfile)(1)
        Dim shaProfile As Object = shaContainer.Profile
        Utils.SetShapePosition(shaProfile, 0, 0, 0)

        '
        '***************************************************************
        '
        '       1 dichiaro un percorso per la turn
        '
        '***************************************************************
        '
        Dim v7 As Double = dblOffset * Cos(Math.PI / 6)
        ' v7 and v8 are the legs of a 30° slope of length dblOffset. With D=20, dblOffset=2,
        ' v7≈1.732 and v8=1.
        Dim v8 As Double = dblOffset * Sin(Math.PI / 6)
        Dim signum As Double
        ' bottom flips the sign of every height in the profile, mirroring the cut about the anchor
        ' plane so the slope faces the other way.
        If bottom Then
            signum = -1
        Else
            signum = 1
        End If
        Dim shaPath = shaProfile.Components(EyeShapeComponentTypes.triPath).Add
            ' disegno il profilo di taglio della testa
            shaPath.SetStartPoint(dblD / 2, 0)
            ' Closed profile starting at radius D/2: down the 30° slope, out by dblOffset/4, back
            ' across zero by dblOffset/8, then in to the start. With D=20 the points are (10,0)
            ' (11.732,-1) (12.232,-1) (12.232,0.25) (10,0.25). Turned round the axis and
            ' subtracted, it removes material only beyond radius D/2.
            shaPath.AddLineTo(dblD / 2 + v7, -v8 * signum)
            shaPath.AddLineTo(dblD / 2 + v7 + dblOffset / 4, -v8 * signum)
            shaPath.AddLineTo(dblD / 2 + v7 + dblOffset / 4, dblOffset / 8 * signum)
            shaPath.AddLineTo(dblD / 2, dblOffset / 8 * signum)
            shaPath.AddLineTo(dblD / 2, 0)


            shp.Update()

            shp.ResetSizeBox()


    End Sub
    Private Sub ReshapeQuadro(parent As Object, dblD As Double, dblH As Double, bottom As Boolean)
        '
        '   usato per modificare la   testa
        '

        '
        ' devo creare un componente triSweep per modificare la forzma dell'esagono
        '

        Dim dblOffset As Double = dblD / 5
        Dim shpHist As Object = parent.Components(EyeShapeComponentTypes.triHistory)(1)

        ' ora devo aggiungere uno shape al suo interno
        Dim shp As Object = shpHist.Shapes(EyeShapeTypes.triTurnShape).Add

        Utils.InitializeSizebox(shp, dblOffset, dblOffset, dblOffset)

            '
            ' posiziono l'ANCHOR VARIABLE sopra la parte piana del cilindro dove lo devo inserire
            '
        Utils.SetShapeAnchorPosition(shp, 0, 0, -dblH)

            '
            '*************************************************************************************
            '
            '       dichiaro lo shape e le sue componenti
            '
            '*************************************************************************************
            '

            Utils.SetShapePosition(shp, 0, 0, 0)
            Dim sweepComp As Object = shp.components(EyeShapeComponentTypes.triSweep)(1)
            sweepComp.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
        sweepComp.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles ' tolgo le manine per toccarlo


        shp.Name = "Head Reshaping"


            ' dichiaro la turn e prendo il suo profilo di taglio in modo da modificarlo
            Dim shaContainer = shp.Components(EyeShapeComponentTypes.triProfile)(1)
        Dim shaProfile As Object = shaContainer.Profile
        Utils.SetShapePosition(shaProfile, 0, 0, 0)

        '
        '***************************************************************
        '
        '       1 dichiaro un percorso per la turn
        '
        '***************************************************************
        '
        Dim v7 As Double = dblOffset * Cos(Math.PI / 6)
        ' Same profile as ReshapeEsagonale, but dblOffset is D/5, twice as large. With D=20,
        ' v7≈3.464 and v8=2.
        Dim v8 As Double = dblOffset * Sin(Math.PI / 6)
        Dim signum As Double
        If bottom Then
            signum = -1
        Else
            signum = 1
        End If

        Dim shaPath = shaProfile.Components(EyeShapeComponentTypes.triPath).Add
            ' disegno il profilo di taglio della testa
            shaPath.SetStartPoint(dblD / 2, 0)
            shaPath.AddLineTo(dblD / 2 + v7, -v8 * signum)
            shaPath.AddLineTo(dblD / 2 + v7 + dblOffset / 4, -v8 * signum)
            shaPath.AddLineTo(dblD / 2 + v7 + dblOffset / 4, dblOffset / 8 * signum)
            shaPath.AddLineTo(dblD / 2, dblOffset / 8 * signum)
            shaPath.AddLineTo(dblD / 2, 0)


            shp.Update()

            shp.ResetSizeBox()

    End Sub

    Private Sub reshapeCalottaPiana(parent As Object, dblD As Double, dblR As Double, dblH As Double, dblHCalotta As Double)

        ' dblLaterale is the circumradius of a hexagon with D across flats, which equals its side
        ' length. With D=20 it is 20/2/cos30° ≈ 11.547.
        Dim dblLaterale As Double = dblD / 2 / Math.Cos(Math.PI / 6)

        Dim shHist As Object = parent.Components(EyeShapeComponentTypes.triHistory)(1)

        ' creo la sizebox esterna del cilindro
        Dim shCalotta As Object = shHist.shapes(EyeShapeTypes.triExtrudeShape).add
        ' The sizebox matches the outer circle radius D/2 + dblR and the recess depth.
        Utils.InitializeSizebox(shCalotta, dblD / 2 + dblR, dblD / 2 + dblR, dblHCalotta)

        ' setto la posizione dell'anchor variable
        Utils.SetShapePosition(shCalotta, 0, 0, 0) ' la mia sizebox è alta sull'X -altrimenti setglobalAnchorPosition
        Utils.SetShapeAnchorPosition(shCalotta, 0, 0, -dblH)

        shCalotta.Name = "Recess"

        Dim shCompExt As Object = shCalotta.components(EyeShapeComponentTypes.triProfile)(1)
        ' imposto il percorso esterno del cilindro
        Dim shProfExt As Object = shCompExt.Profile
        Utils.SetShapePosition(shProfExt, 0, 0, 0)
        Dim shPath As Object = shProfExt.components(EyeShapeComponentTypes.triPath).add

        ' Hexagon with flats at x = ±D/2 and corners at (0, ±dblLaterale); the path closes on its
        ' start point. With D=20 the corners are (±10, ±5.774) and (0, ±11.547).
        shPath.SetStartPoint(dblD / 2, dblLaterale / 2)
        shPath.AddLineTo(0, dblLaterale)
        shPath.AddLineTo(-dblD / 2, dblLaterale / 2)
        shPath.AddLineTo(-dblD / 2, -dblLaterale / 2)
        shPath.AddLineTo(0, -dblLaterale)
        shPath.AddLineTo(dblD / 2, -dblLaterale / 2)
        shPath.AddLineTo(dblD / 2, dblLaterale / 2)

        ' imposto il percorso interno della calotta
        shPath = shProfExt.components(EyeShapeComponentTypes.triPath).add

        shPath.SetStartPoint(0, 0)
        ' This circle is the outer boundary of the cut, and the region between hexagon and circle
        ' is extruded dblHCalotta and subtracted. The corners reach about 0.577·D, so the circle
        ' clears them only when dblR exceeds about 0.077·D.
        shPath.AddEllipse(0, 0, dblD / 2 + dblR)

        Dim shSweep = shCalotta.components(EyeShapeComponentTypes.triSweep)(1)
        shSweep.Variable(EyeSolidComponentVariables.triOperationType).value = EyeShapeOperationTypes.triSubtract
        shSweep.Variable(EyeSolidComponentVariables.triActivatedEditHandles).Value = EyeActivatedEditHandles.triNoEditHandles ' tolgo le manine per toccarlo

        shCalotta.Update()

        shCalotta.ResetSizeBox()

    End Sub
End Module
