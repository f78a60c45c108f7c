' Cuts matching holes into the parts a screw passes through, working from the ray hits that
' HoleUtils.RayTestForHoles gathers along the screw. The single method first builds the screw's
' global start point and axis direction. It then converts the screw's diameter, length and pitch
' into the unit m_iUnit. After that it runs three passes over the hits in a fixed order: the first
' hit for the start part, a backward scan for the last part, and whatever is left for intermediate
' parts. Each pass removes or bounds the hits it has used, so later passes see only the rest.
' Along the way it writes back m_dblL with the shape's measured length and, on the counterbore
' path, m_dblDepthHole.
Option Strict Off
Option Explicit On

Imports ICAOCommon
Imports interop.ICApiIronCAD

Partial Public Class Screw
	Inherits ICAOCommon.IC2DProjectedThreads
	
	'private variable

	''' <summary>
	''' Add holes to part
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
    Private Function addHoleToPart(ByVal objBoltShape As Object, ByVal cIZBoltElem As IZElement, ByVal iHoleStartType As Integer, _
                                 ByVal iHoleInterType As Integer, ByVal iHoleLastType As Integer, _
                                 ByVal iTollIdx1 As Integer, ByVal iTollIdx2 As Integer, ByVal iTollIdx3 As Integer, ByVal bHoleLenAsScrew As Boolean) As Boolean

        ' Result of the ray test; when it is False every pass is skipped and only the hit
        ' collection is released at the end.
        Dim bHoleFound As Boolean = False
        Dim colHolesPart As Collection
        colHolesPart = New Collection
        Dim cIZRayResult As IZRayTestResult
        Dim iIdx As Integer
        Dim lHolesPart As Long
        Dim bIdElemInclude As Boolean
        ' Sized after the ray test with one more slot than there are hits: slot 0 takes the start
        ' part's element id, slot 1 the last part's and slot i the intermediate hit read at index
        ' i.
        Dim arrBoltIds() As Long
        Dim i As Integer
        Dim dblXStart As Double
        Dim dblYStart As Double
        Dim dblZStart As Double
        Dim dblThreadLen As Double
        Dim cSceneElem As IZSceneElement
        Dim cXformMatrix As ZMathMatrix
        Dim cIcMatrixStart As ICMatrix4d
        Dim xAngle As Double, yAngle As Double, zAngle As Double, theta As Double
        Dim cIcVectorAxis As ICVector4d
        Dim cIcVetorStart As ICVector4d
        Dim dbX As Double, dbY As Double, dbZ As Double
        Dim cXformMatrix2 As ZMathMatrix
        Dim cIcMatrixStart2 As ICMatrix4d
        Dim cIcVetorStart2 As ICVector4d
        Dim bMetricShape As Boolean
        Dim objUtils As ICAOCommon.UnitUtils
        Dim vDim1 As Object
        Dim vDim2 As Object
        Dim vDim3 As Object
        Dim dblDiamTollT As Double
        Dim dblDiamTollTI As Double
        Dim dblDiamTollTE As Double
        Dim dblPassoFilettoT As Double
        Dim bIsBoltHole As Boolean
        ' Upper index of hits the intermediate pass may read; it starts at the hit count and is
        ' lowered by the last-part pass.
        Dim iLoop As Integer
        Dim cIZRayResultValidato As IZRayTestResult

        Dim dblXGlobal As Double
        Dim dblYGlobal As Double
        Dim dblZGlobal As Double

        Dim dblDistBtwHoles As Double

        Dim dblXGlobal2 As Double
        Dim dblYGlobal2 As Double
        Dim dblZGlobal2 As Double
        Dim dblDistBtwHoles2 As Double
        Dim dblDistanceAssie As Double

        Dim vLength As Object
        Dim dblRealLength As Double

        ''''''''''''''''''''''''''''''''''''''''''''''
        'Proiettatura dei foro in base alla direzione
        ''''''''''''''''''''''''''''''''''''''''''''''
        bHoleFound = HoleUtils.RayTestForHoles(objBoltShape, colHolesPart, cIZBoltElem, m_dblD / 2)

        ''''''''''''''''''''''''''''''''''''''''
        'Recupera gli id degli elementi proiettati
        ''''''''''''''''''''''''''''''''''''''''
        If bHoleFound Then


            ' The bolt element is read as a scene element to reach its transforms. The translation
            ' of the global transform is the screw origin in global coordinates, and its
            ' axis-angle split gives the rotation used below to orient the screw axis.
            cSceneElem = cIZBoltElem
            cXformMatrix = cSceneElem.GetTransformToGlobal
            cIcMatrixStart = Utils.GetMatrix4dFromArray(cXformMatrix.Data, objBoltShape.page)

            cIcMatrixStart.GetTranslation(dblXStart, dblYStart, dblZStart)
            cIcMatrixStart.GetAxisAndAngle(xAngle, yAngle, zAngle, theta)

            ' cIcVectorAxis holds the origin point, while cIcVetorStart holds the rotation axis (a
            ' direction, not a point).
            cIcVectorAxis = New ICVector4d
            cIcVectorAxis.SetPosition(dblXStart, dblYStart, dblZStart)

            cIcVetorStart = New ICVector4d
            cIcVetorStart.SetPosition(xAngle, yAngle, zAngle)

            ' Only the Z translation of the anchor transform is used; it is the distance the
            ' origin is moved along the screw axis to reach the start point.
            cXformMatrix2 = cSceneElem.GetAnchorTransform
            cIcMatrixStart2 = Utils.GetMatrix4dFromArray(cXformMatrix2.Data, objBoltShape.page)
            cIcMatrixStart2.GetTranslation(dbX, dbY, dbZ)


            ' Rotating the local Z unit vector about the rotation axis by theta gives the screw
            ' axis direction in global space; VerifyHoleDirection checks every later hit against
            ' it. With theta at 0 the vector stays (0,0,1).
            cIcVetorStart2 = New ICVector4d
            cIcVetorStart2.SetPosition(0, 0, 1)
            cIcVetorStart2.RotateAboutArbitraryAxis(cIcVetorStart, theta)

            cIcVectorAxis.MoveAlongVector(cIcVetorStart2, dbZ)

            ' This shifted point is the reference from which every hit distance below is measured.
            dblXStart = cIcVectorAxis.X
            dblYStart = cIcVectorAxis.Y
            dblZStart = cIcVectorAxis.Z

            ' ReDim with the count gives indices 0 to count, one more slot than hits, so index i
            ' of any hit still fits after removals.
            lHolesPart = colHolesPart.Count
            ReDim arrBoltIds(lHolesPart)
            ' bMetricShape picks the metric or non-metric branch in the tolerance and pitch
            ' lookups; it is True only when m_iUnit is METER.
            bMetricShape = False
            If m_iUnit = ICAOCommon.UnitUtils.ICUnit.METER Then
                bMetricShape = True
            End If
            objUtils = New ICAOCommon.UnitUtils

            ' Stored sizes are in page units. The hole helpers get them in the table unit m_iUnit.
            vDim1 = objUtils.ConvertUnits(objBoltShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
            ' Length and pitch get the same conversion as the diameter, so all three reach the
            ' hole helpers in the same unit.
            vLength = objUtils.ConvertUnits(objBoltShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
            vDim3 = objUtils.ConvertUnits(objBoltShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)

            ' When the shape's measured length differs from the stored one, the measured length
            ' wins: vLength is recomputed and m_dblL is overwritten, so the field keeps the new
            ' value after this call.
            dblRealLength = Utils.GetRealLengthOfScrew(objBoltShape)

            If dblRealLength <> m_dblL Then
                vLength = objUtils.ConvertUnits(objBoltShape.page, dblRealLength, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
                m_dblL = dblRealLength
            End If

            ' Three toleranced diameters from the same nominal size: index 1 for the start part,
            ' index 2 for intermediate parts, index 3 for the last part.
            dblDiamTollT = DataUtils.getTollValue(vDim1, iTollIdx1, bMetricShape)
            dblDiamTollTI = DataUtils.getTollValue(vDim1, iTollIdx2, bMetricShape)
            dblDiamTollTE = DataUtils.getTollValue(vDim1, iTollIdx3, bMetricShape)
            ' Reach along the axis: hits farther than this from the start point get no hole. The
            ' counterbore path lengthens it before the later passes use it.
            dblThreadLen = m_dblL

            ' Start part: only the first hit in the collection is considered, and only when a
            ' start hole type is requested.
            If iHoleStartType > 0 Then
                cIZRayResult = colHolesPart.Item(1)
                arrBoltIds(0) = cIZRayResult.HitElement.Id

                vDim2 = Utils.XformIZElementToTShape(objBoltShape.application.activePage, cIZRayResult.HitElement)
                ' The hit's global position gives its straight-line distance from the start point.
                Call HoleUtils.GetRayGlobalPosition(objBoltShape.application.activePage, cIZRayResult, dblXGlobal, dblYGlobal, dblZGlobal)

                dblDistBtwHoles = System.Math.Sqrt((dblXStart - dblXGlobal) ^ 2 + (dblYStart - dblYGlobal) ^ 2 + (dblZStart - dblZGlobal) ^ 2)
                ' The start part must lie near the head, within one fifth of the reach. Example: a
                ' reach of 40 gives a limit of 8, so a hit 6 away is drilled, while one 10 away
                ' leaves the start part without a hole and the function result unset.
                If dblDistBtwHoles < dblThreadLen / 5 Then
                    bIsBoltHole = True
                    addHoleToPart = True
                    ' Type 1 makes a through hole, or a blind hole of length vLength when the hole
                    ' must follow the screw length.
                    If iHoleStartType = 1 Then 'simple hole
                        If Not bHoleLenAsScrew Then
                            HoleUtils.addThroughSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDiamTollT, iTollIdx1, bMetricShape, True)
                        Else
                            HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDiamTollT, iTollIdx1, vLength, False, 0, bMetricShape, True, False, True)
                        End If
                        ' Every hit on the same element is removed, walking backward so the
                        ' 1-based Collection indices still ahead stay valid; the later passes then
                        ' never drill this part again.
                        lHolesPart = colHolesPart.Count
                        For iIdx = lHolesPart To 1 Step -1
                            cIZRayResultValidato = colHolesPart.Item(iIdx)
                            If cIZRayResultValidato.HitElement.Id = cIZRayResult.HitElement.Id Then
                                colHolesPart.Remove(iIdx)
                            End If
                        Next
                    ElseIf iHoleStartType = 4 Then 'filetto
                        ' Pitch is the screw's own converted pitch in the metric case and comes
                        ' from the thread table otherwise. bIsBoltHole is True only when tolerance
                        ' index 1 is 0, and is handed to the thread helpers.
                        dblPassoFilettoT = vDim3
                        bIsBoltHole = False
                        If iTollIdx1 = 0 Then bIsBoltHole = True
                        If Not bMetricShape Then dblPassoFilettoT = DataUtils.getPassoFilettoValue(vDim1, iTollIdx1)

                        If Not bHoleLenAsScrew Then
                            HoleUtils.addThroughSimpleHoleThreadToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblPassoFilettoT, bMetricShape, bIsBoltHole, True)
                        Else
                            ' In the blind threaded case vLength serves as both hole length and
                            ' thread length.
                            HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblPassoFilettoT, 0, vLength, True, vLength, bMetricShape, True, bIsBoltHole, True)
                        End If
                        ' Same backward purge of the start element as in the simple-hole case.
                        lHolesPart = colHolesPart.Count
                        For iIdx = lHolesPart To 1 Step -1
                            cIZRayResultValidato = colHolesPart.Item(iIdx)
                            If cIZRayResultValidato.HitElement.Id = cIZRayResult.HitElement.Id Then
                                colHolesPart.Remove(iIdx)
                            End If
                        Next
                    ElseIf iHoleStartType = 2 Then 'contro lavorato
                        ' The listed head types get a counterbore; every other screw type falls to
                        ' the countersink branch.
                        If m_iScrewType = ScrewTypes.VT_CILINDRICA_ESAGONOINCASSATO Or m_iScrewType = ScrewTypes.VT_BOTTONE_ESAGONOINCASSATO _
                                Or m_iScrewType = ScrewTypes.VT_CILINDRICA_INTAGLIO Or m_iScrewType = ScrewTypes.VT_CILINDRICA_CALOTTA_CROCEPZ Or _
                                m_iScrewType = ScrewTypes.VT_CILINDRICA_CALOTTA_CROCEPH Or m_iScrewType = ScrewTypes.VT_TORX_EXTERNAL Then

                            Dim gsetGroup As Object
                            Dim lVal1 As Long
                            Dim dblWasherThickness As Double
                            Dim dblWasherDiameter As Double
                            Dim dblWasherToHead As Double
                            Dim dblWasherKToHead As Double

                            ' The number variable at position 2 of the shape's first variable
                            ' component is passed to the washer helpers to find the washers under
                            ' the head.
                            gsetGroup = objBoltShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
                            lVal1 = gsetGroup.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value

                            dblWasherThickness = Utils.GetThicknessOfWashersUnderHead(objBoltShape, lVal1)
                            dblWasherDiameter = Utils.GetDiameterOfWashersUnderHead(objBoltShape, lVal1)
                            dblWasherToHead = 0
                            dblWasherKToHead = 0
                            ' With washers under the head, the counterbore diameter is 1.2 times
                            ' the washer diameter and its base depth is the head height K. Without
                            ' washers, the table values from getIncassoValue are used; if that
                            ' lookup fails, 1.2 times S and K take their place.
                            If dblWasherDiameter > 0 Then
                                dblWasherToHead = objUtils.ConvertUnits(objBoltShape.page, dblWasherDiameter, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit) * 1.2
                                dblWasherKToHead = objUtils.ConvertUnits(objBoltShape.page, m_dblK, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)

                                ' m_dblDepthHole is a shared field; on both K paths it takes the
                                ' stored K, but after a successful table lookup it takes the
                                ' converted table depth.
                                m_dblDepthHole = m_dblK
                            Else
                                If Not DataUtils.getIncassoValue(vDim1, dblWasherToHead, dblWasherKToHead, bMetricShape) Then
                                    m_dblDepthHole = m_dblK
                                    dblWasherToHead = objUtils.ConvertUnits(objBoltShape.page, m_dblS, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit) * 1.2
                                    dblWasherKToHead = objUtils.ConvertUnits(objBoltShape.page, m_dblK, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
                                Else
                                    m_dblDepthHole = dblWasherKToHead
                                End If
                            End If

                            ' The reach grows by the counterbore depth and washer thickness, so
                            ' the last and intermediate passes look farther. Example: reach 40,
                            ' depth 6 and washers 2 give 48.
                            dblThreadLen = dblThreadLen + dblWasherKToHead + dblWasherThickness
                            If Not bHoleLenAsScrew Then
                                ' The counterbore depth passed is head depth plus washer
                                ' thickness; in the blind case the hole length is vLength plus the
                                ' head depth.
                                HoleUtils.addThroughCBoreHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblWasherToHead, dblWasherKToHead + dblWasherThickness, dblDiamTollT, iTollIdx1, bMetricShape)
                            Else
                                HoleUtils.addCBoreHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblWasherToHead, dblWasherKToHead + dblWasherThickness, dblDiamTollT, iTollIdx1, vLength + dblWasherKToHead, bMetricShape)
                            End If
                            ' Same backward purge of the start element.
                            lHolesPart = colHolesPart.Count
                            For iIdx = lHolesPart To 1 Step -1
                                cIZRayResultValidato = colHolesPart.Item(iIdx)
                                If cIZRayResultValidato.HitElement.Id = cIZRayResult.HitElement.Id Then
                                    colHolesPart.Remove(iIdx)
                                End If
                            Next

                        Else 'svazzato
                            Dim dblRData As Double
                            Dim dblAData As Double
                            Dim dblDData As Double

                            ' Countersink: R is the converted head height K, A is R times the
                            ' tangent of half the angle m_dblV1 (degrees turned to radians) times
                            ' 2, and the diameter passed is 2A. Example: K 5 and V1 90 give tan
                            ' 45° = 1, A 10 and a diameter of 20.
                            dblRData = objUtils.ConvertUnits(objBoltShape.page, m_dblK, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
                            dblAData = dblRData * System.Math.Tan(m_dblV1 * (2 * System.Math.PI / 360) / 2) * 2
                            dblDData = dblAData * 2

                            If Not bHoleLenAsScrew Then
                                HoleUtils.addThroughCSinkHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDData, m_dblV1, dblDiamTollT, iTollIdx1, bMetricShape)
                            Else
                                HoleUtils.addCSinkHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDData, m_dblV1, dblDiamTollT, iTollIdx1, vLength, bMetricShape)
                            End If
                            ' Same backward purge of the start element.
                            lHolesPart = colHolesPart.Count
                            For iIdx = lHolesPart To 1 Step -1
                                cIZRayResultValidato = colHolesPart.Item(iIdx)
                                If cIZRayResultValidato.HitElement.Id = cIZRayResult.HitElement.Id Then
                                    colHolesPart.Remove(iIdx)
                                End If
                            Next

                        End If
                    End If
                End If
            End If

            ' When no last-part type is requested, iLoop keeps the full count and the intermediate
            ' pass sees every remaining hit.
            iLoop = colHolesPart.Count
            If iHoleLastType > 0 Then

                lHolesPart = colHolesPart.Count

                ' Scanning from the end, the first hit that faces the axis direction and lies
                ' within reach becomes the last part; Exit For ends the scan there, so at most one
                ' last part is drilled.
                For iIdx = lHolesPart To 1 Step -1

                    cIZRayResult = colHolesPart.Item(iIdx)

                    Call HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResult, dblXGlobal2, dblYGlobal2, dblZGlobal2)
                    dblDistBtwHoles2 = System.Math.Sqrt((dblXStart - dblXGlobal2) ^ 2 + (dblYStart - dblYGlobal2) ^ 2 + (dblZStart - dblZGlobal2) ^ 2)
                    ' Debug.Print is compiled only into debug builds and has no effect on the
                    ' holes.
                    Debug.Print(cIZRayResult.HitElement.Name)

                    If HoleUtils.VerifyHoleDirection(cIZRayResult, cIcVetorStart2, objBoltShape.application.activePage) Then
                        If dblDistBtwHoles2 <= dblThreadLen Then
                            ' If the entry just before is the same element and also within reach,
                            ' that earlier hit is used instead and iIdx steps back to it; the
                            ' distance used for the depth below is then the earlier hit's.
                            If iIdx > 1 Then
                                cIZRayResultValidato = colHolesPart.Item(iIdx - 1)
                                If cIZRayResultValidato.HitElement.Id = cIZRayResult.HitElement.Id Then
                                    Call HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResultValidato, dblXGlobal2, dblYGlobal2, dblZGlobal2)
                                    dblDistBtwHoles2 = System.Math.Sqrt((dblXStart - dblXGlobal2) ^ 2 + (dblYStart - dblYGlobal2) ^ 2 + (dblZStart - dblZGlobal2) ^ 2)
                                    If dblDistBtwHoles2 <= dblThreadLen Then
                                        cIZRayResult = colHolesPart.Item(iIdx - 1)
                                        iIdx = iIdx - 1
                                    End If
                                End If
                            End If
                            arrBoltIds(1) = cIZRayResult.HitElement.Id
                            If iHoleLastType > 0 Then
                                Select Case iHoleLastType
                                    Case 1  'simple hole
                                        If Not bHoleLenAsScrew Then
                                            HoleUtils.addThroughSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDiamTollTE, iTollIdx3, bMetricShape, False)
                                        Else
                                            ' Blind depth is the reach left past the hit, rounded
                                            ' to two decimals. Example: a reach of 40 and a hit at
                                            ' 32 give 8.
                                            dblDistanceAssie = System.Math.Round(dblThreadLen - dblDistBtwHoles2, 2)
                                            HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDiamTollTE, iTollIdx3, dblDistanceAssie, False, 0, bMetricShape, True, False, False)
                                        End If

                                    Case 4  'filetto
                                        dblPassoFilettoT = vDim3
                                        bIsBoltHole = False
                                        If iTollIdx3 = 0 Then bIsBoltHole = True
                                        If Not bMetricShape Then dblPassoFilettoT = DataUtils.getPassoFilettoValue(vDim1, iTollIdx3)
                                        If Not bHoleLenAsScrew Then
                                            HoleUtils.addThroughSimpleHoleThreadToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblPassoFilettoT, bMetricShape, bIsBoltHole, False)
                                        Else
                                            ' Same remaining-reach depth, used here as both hole
                                            ' length and thread length.
                                            dblDistanceAssie = System.Math.Round(dblThreadLen - dblDistBtwHoles2, 2)
                                            HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblPassoFilettoT, 0, dblDistanceAssie, True, dblDistanceAssie, bMetricShape, True, bIsBoltHole, False)
                                        End If

                                    Case 5  'filetto
                                        Dim dblDepthHole As Double
                                        dblPassoFilettoT = vDim3
                                        bIsBoltHole = False
                                        If iTollIdx3 = 0 Then bIsBoltHole = True
                                        If Not bMetricShape Then dblPassoFilettoT = DataUtils.getPassoFilettoValue(vDim1, iTollIdx3)
                                        dblDistanceAssie = System.Math.Round(dblThreadLen - dblDistBtwHoles2, 2)
                                        ' Type 5 always makes a blind threaded hole, whatever
                                        ' bHoleLenAsScrew says: the thread length is the remaining
                                        ' reach and the hole depth adds 3.5 pitches. Example:
                                        ' remaining 8 and pitch 1.25 give a depth of 12.375.
                                        dblDepthHole = dblDistanceAssie + dblPassoFilettoT * 3.5
                                        HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblPassoFilettoT, 0, dblDepthHole, True, dblDistanceAssie, bMetricShape, False, bIsBoltHole, False)
                                End Select

                            End If
                            ' iLoop starts just below the chosen hit, and each purged entry at or
                            ' below it lowers the bound by one. Example: 6 hits, last part at 5
                            ' and the same element also at 2: iLoop becomes 4, then 3, covering
                            ' the original hits 1, 3 and 4.
                            iLoop = iIdx - 1
                            For i = colHolesPart.Count To 1 Step -1
                                cIZRayResultValidato = colHolesPart.Item(i)
                                If cIZRayResultValidato.HitElement.Id = cIZRayResult.HitElement.Id Then
                                    colHolesPart.Remove(i)
                                    If i <= iLoop Then iLoop = iLoop - 1
                                End If
                            Next
                            Exit For
                        End If
                    End If
                Next

            End If
            ' Intermediate parts: every remaining hit facing the axis direction and within reach
            ' gets a hole. Start-part hits removed above are not seen here, nor the last part's (iLoop).
            If iHoleInterType > 0 Then

                ' Only hits up to iLoop are read; hole types other than 1 and 4 make no hole here.
                For i = 1 To iLoop
                    cIZRayResult = colHolesPart.Item(i)
                    bIdElemInclude = False

                    'Ricavo il verso dell'asse sono se coincidenti
                    If HoleUtils.VerifyHoleDirection(cIZRayResult, cIcVetorStart2, objBoltShape.application.activePage) Then
                        If bIdElemInclude = False Then 'Foro non utlizzato per la testa o l'eventuale rosetta
                            Call HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResult, dblXGlobal, dblYGlobal, dblZGlobal)
                            ' Same reach limit as for the last part, measured from the start
                            ' point.
                            dblDistBtwHoles = System.Math.Sqrt((dblXStart - dblXGlobal) ^ 2 + (dblYStart - dblYGlobal) ^ 2 + (dblZStart - dblZGlobal) ^ 2)
                            Debug.Print(cIZRayResult.HitElement.Name)
                            If dblDistBtwHoles <= dblThreadLen Then
                                Debug.Print(cIZRayResult.HitElement.Name)
                                Debug.Print((cIZRayResult.HitPoint.Z * 1000))

                                ' Each accepted hit gets its own hole; entries are not purged
                                ' here, since no later pass reads the collection.
                                arrBoltIds(i) = cIZRayResult.HitElement.Id
                                Call HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResult, dblXGlobal, dblYGlobal, dblZGlobal)
                                Select Case iHoleInterType
                                    Case 1 'simple hole
                                        If Not bHoleLenAsScrew Then
                                            HoleUtils.addThroughSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDiamTollTI, iTollIdx2, bMetricShape, False)
                                        Else
                                            ' Depth is the remaining reach past this hit, as for
                                            ' the last part.
                                            dblDistanceAssie = System.Math.Round(dblThreadLen - dblDistBtwHoles, 2)
                                            HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblDiamTollTI, iTollIdx2, dblDistanceAssie, False, 0, bMetricShape, True, False, False)
                                        End If

                                    Case 4  'filetto
                                        Dim dblPasso As Double
                                        Dim bIsInterBoltHole As Boolean
                                        dblPasso = vDim3
                                        bIsInterBoltHole = False
                                        ' bIsInterBoltHole follows tolerance index 2 the way
                                        ' bIsBoltHole follows indices 1 and 3.
                                        If iTollIdx2 = 0 Then bIsInterBoltHole = True
                                        If Not bMetricShape Then dblPasso = DataUtils.getPassoFilettoValue(vDim1, iTollIdx2)

                                        If Not bHoleLenAsScrew Then
                                            HoleUtils.addThroughSimpleHoleThreadToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblPasso, bMetricShape, bIsInterBoltHole, False)
                                        Else
                                            dblDistanceAssie = System.Math.Round(dblThreadLen - dblDistBtwHoles, 2)
                                            HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZBoltElem, vDim1, dblPasso, 0, dblDistanceAssie, True, dblDistanceAssie, bMetricShape, True, bIsInterBoltHole, False)
                                        End If

                                End Select
                            End If

                        End If
                    End If
                Next
            End If
        End If

        ' The hit collection is local to this call and is emptied before returning, whichever path
        ' was taken.
        colHolesPart.Clear()
        colHolesPart = Nothing

    End Function

End Class
