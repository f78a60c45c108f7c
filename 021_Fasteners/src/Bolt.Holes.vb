#Region "Imports"

Imports System.Runtime.InteropServices
Imports ICADApi = interop.ICApiIronCAD
Imports System.Math
Imports Microsoft.Win32

#End Region

Partial Public Class Bolt
    Inherits ICAOCommon.IC2DProjectedThreads


#Region "Variables"
    ''' Define variables
    'main section

#End Region

#Region "Conditions holes for bolt"
    ''' <summary>
    ''' This cuts up to three kinds of hole for the bolt: a start hole in the nearest part, a
    ''' last hole in the farthest part within reach, and intermediate holes in the parts
    ''' between. Each type value 0 skips that kind, and each kind uses its own tolerance index.
    ''' </summary>
    Private Function addHoleToPart(ByVal objBoltShape As Object, ByVal cIZElem As ICADApi.IZElement, iHoleStartType As Integer, iHoleInterType As Integer, iHoleLastType As Integer, iTollIdx1 As Integer, iTollIdx2 As Integer, iTollIdx3 As Integer, bHoleLenAsScrew As Boolean) As Boolean

        Dim bToolReturn As Boolean

        Dim cColl As New Collection

        Dim iHoleLast As Integer

        Dim iRayResultsCount As Long

        'ICAD
        Dim iNoBoolean As Integer, iOrdPos As Integer
        Dim cIZRayResult As ICADApi.IZRayTestResult

        Dim iHolesToCut() As Long

        Dim distance As Double

        Dim bHasFound As Boolean

        Dim bOnlyClearHole As Boolean

        Dim lLastPartID As Long

        ' The ray radius is half of m_dblD. If the ray test fails, nothing below runs and the
        ' function returns False.
        If HoleUtils.RayTestForHoles(objBoltShape, cColl, cIZElem, m_dblD / 2) Then

            'copy move matrixes
            Dim cComponentMatrixForFindPosizion As ICAOCommon.ICMatrix4d
            Dim cComponentMatrixForDepth As ICAOCommon.ICMatrix4d
            Dim cIZMatrix As ICADApi.ZMathMatrix

            Dim dScrewX As Double, dScrewY As Double, dScrewZ As Double
            Dim dQW As Double, dQX As Double, dQY As Double, dQZ As Double

            Dim cAxis As ICAOCommon.ICVector4d, cPosition As ICAOCommon.ICVector4d
            Dim cBoltPartAxis As ICAOCommon.ICVector4d


            Dim dDpPosX As Double, dDpPosY As Double, dDpPosZ As Double


            Dim dblTollHoleDia1 As Double, dblTollHoleDia2 As Double, dblTollHoleDia3 As Double

            Dim dblLengthScrew As Double

            Dim IZSceneElement As ICADApi.IZSceneElement

            Dim bIsInch As Boolean

            Dim oUnitUtils As ICAOCommon.UnitUtils

            Dim objAreaQueryResolution
            Dim objHoleDia
            Dim objHoleDepth
            Dim dblLenScrew As Double

            IZSceneElement = cIZElem

            cIZMatrix = IZSceneElement.GetTransformToGlobal
            ' convert matrix to readable class matrix
            cComponentMatrixForFindPosizion = Utils.GetMatrix4dFromArray(cIZMatrix.Data, objBoltShape.page)
            ' The bolt global translation is the first ray origin, and its rotation is read as
            ' an axis plus an angle in dQW.
            cComponentMatrixForFindPosizion.GetTranslation(dScrewX, dScrewY, dScrewZ)
            cComponentMatrixForFindPosizion.GetAxisAndAngle(dQX, dQY, dQZ, dQW)

            ' Create an IC4 vector to hold the start position of the ray.
            cPosition = New ICAOCommon.ICVector4d
            cPosition.SetPosition(dScrewX, dScrewY, dScrewZ)

            ' Create an IC4 vector to hold the axis of the ray.
            cAxis = New ICAOCommon.ICVector4d
            ' cAxis takes its copy of the rotation axis now because dQX, dQY and dQZ are
            ' overwritten with hit positions later. Moving this line after those calls would
            ' rotate the bolt axis about a hit point.
            cAxis.SetPosition(dQX, dQY, dQZ)

            cIZMatrix = IZSceneElement.GetAnchorTransform
            cComponentMatrixForDepth = Utils.GetMatrix4dFromArray(cIZMatrix.Data, objBoltShape.page)
            cComponentMatrixForDepth.GetTranslation( _
                dDpPosX, _
                dDpPosY, _
                dDpPosZ)

            'in dDpPosZ the value of depth of Ray

            cBoltPartAxis = New ICAOCommon.ICVector4d
            'imposto che l'asse principale della vite su cui si misura la lunghezza e' l'asse Z
            cBoltPartAxis.SetPosition(0, 0, 1)
            'ruoto l'asse della vite parallela all'asse Z del ray.
            cBoltPartAxis.RotateAboutArbitraryAxis(cAxis, dQW)
            ' The ray origin is shifted along the rotated bolt axis by the anchor Z offset.
            ' All later distance checks measure from this shifted point, not from the raw
            ' component translation.
            cPosition.MoveAlongVector(cBoltPartAxis, dDpPosZ)

            ' retrieve back the position vector
            dScrewX = cPosition.X
            dScrewY = cPosition.Y
            dScrewZ = cPosition.Z

            iRayResultsCount = cColl.Count

            ' The array holds indices 0 to count. Index 0 is the start part, index 1 the last
            ' part, and the intermediate pass writes by hit index.
            ReDim iHolesToCut(iRayResultsCount)

            bIsInch = False
            If m_iUnit = ICAOCommon.UnitUtils.ICUnit.icUnitInch Then
                bIsInch = True
            End If

            oUnitUtils = New ICAOCommon.UnitUtils

            'Scrivo i diametri richiesti nelle unità di misura corrente
            ' (the stored sizes are in page units, as CreateComponent converts the rows)
            objHoleDia = oUnitUtils.ConvertUnits(objBoltShape.page, m_dblD, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
            objHoleDepth = oUnitUtils.ConvertUnits(objBoltShape.page, m_dblL, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
            objAreaQueryResolution = oUnitUtils.ConvertUnits(objBoltShape.page, m_dblP, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
            'in objHoleDepth I have the length of screw in the unit now

            dblLenScrew = Utils.GetRealLengthOfScrew(objBoltShape)

            ' When the measured screw length differs, m_dblL itself is overwritten, so the
            ' change outlives this call. The depth is converted again so it matches.
            If dblLenScrew <> m_dblL Then
                objHoleDepth = oUnitUtils.ConvertUnits(objBoltShape.page, dblLenScrew, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
                m_dblL = dblLenScrew
            End If


            ' One tolerance diameter is computed for each hole kind: start, intermediate and
            ' last.
            dblTollHoleDia1 = DataUtils.getTollValue(objHoleDia, iTollIdx1, bIsInch)
            dblTollHoleDia2 = DataUtils.getTollValue(objHoleDia, iTollIdx2, bIsInch)
            dblTollHoleDia3 = DataUtils.getTollValue(objHoleDia, iTollIdx3, bIsInch)

            dblLengthScrew = m_dblL
            ' ------------ Check Screw First

            If iHoleStartType > 0 Then 'Foro di partenza

                'assume always first "iRayResultsCount = 1" rayResult because is the nearest point
                'in the object and one screw have one Hole
                cIZRayResult = cColl.Item(1)

                'assegno il primo puntatore guid
                iHolesToCut(0) = cIZRayResult.HitElement.Id

                HoleUtils.GetRayGlobalPosition(objBoltShape.application.activePage, cIZRayResult, dQX, dQY, dQZ)

                distance = Math.Sqrt(Math.Pow(dScrewX - dQX, 2) + Math.Pow(dScrewY - dQY, 2) + Math.Pow(dScrewZ - dQZ, 2))

                ' A start hole is cut only when the nearest hit lies within a fifth of the
                ' screw length from the screw point. For example, a 40 mm screw accepts hits
                ' up to 8 mm away.
                If distance < dblLengthScrew / 5 Then

                    bHasFound = True

                    ' bToolReturn turns True only here, once a start hole is about to be cut.
                    ' A call that cuts only last or intermediate holes still returns False,
                    ' and so does a call whose ray test finds nothing.
                    bToolReturn = True ' tengo traccia del primo elemento toccato se ha una direzione compatibile

                    Select Case iHoleStartType

                        Case 1 ' Simple Hole

                            If bHoleLenAsScrew = False Then
                                HoleUtils.addThroughSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dblTollHoleDia1, (iTollIdx1), bIsInch, True)
                            Else
                                ' With bHoleLenAsScrew set, the hole is blind, with a depth
                                ' equal to the screw length. Otherwise it goes through the
                                ' part.
                                HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dblTollHoleDia1, (iTollIdx1), objHoleDepth, False, 0, bIsInch, True, False, True)
                            End If

                            Dim iCount As Integer

                            'remove the all ray result inside the same object; expected the last
                            For iCount = cColl.Count To 1 Step -1
                                Dim RayRes As ICADApi.IZRayTestResult
                                RayRes = cColl.Item(iCount)
                                If RayRes.HitElement.Id = cIZRayResult.HitElement.Id Then
                                    cColl.Remove(iCount)
                                End If
                            Next

                        Case 4 'thread

                            Dim dThreadPitch As Double

                            ' The converted m_dblP is the default pitch, and it stays in use
                            ' for inch units.
                            dThreadPitch = objAreaQueryResolution

                            Dim bIsRightScrew As Boolean = False

                            ' Tolerance index 0 selects a right-hand thread, and every other
                            ' index gives left-hand.
                            If iTollIdx1 = 0 Then bIsRightScrew = True 'Right Screw tolleranza Media

                            ' For metric units the pitch is read from the table by diameter
                            ' and tolerance index. Inch keeps the converted m_dblP.
                            If bIsInch = False Then
                                'I can change the value of screw lenght
                                'decide if write custom pitch or not
                                dThreadPitch = DataUtils.getPassoFilettoValue(objHoleDia, iTollIdx1)
                            End If

                            If bHoleLenAsScrew = False Then

                                HoleUtils.addThroughSimpleHoleThreadToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dThreadPitch, bIsInch, bIsRightScrew, True)

                            Else
                                HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dThreadPitch, 0, objHoleDepth, True, objHoleDepth, bIsInch, True, bIsRightScrew, True)
                            End If

                            Dim iCount As Integer

                            'remove the all ray result inside the same object; expected the last
                            For iCount = cColl.Count To 1 Step -1
                                Dim RayRes As ICADApi.IZRayTestResult
                                RayRes = cColl.Item(iCount)
                                If RayRes.HitElement.Id = cIZRayResult.HitElement.Id Then
                                    cColl.Remove(iCount)
                                End If
                            Next
                        Case 2 ' Counter Bore

                            ' Hex heads without a collar and square heads get a counterbore.
                            ' Every other bolt type falls to the 90 degree countersink below,
                            ' sized on m_dblS.
                            If m_iBoltType = BoltTypes.ESAGONALE_NOCOLLARINO Or m_iBoltType = BoltTypes.QUADRO Then
                                'the head diameter, in some cases dont exist then I use the spot face
                                Dim objScrew As Object = objBoltShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
                                Dim lLenWasher As Long
                                ' The second number variable of the variable component is
                                ' passed to both washer helpers below.
                                lLenWasher = objScrew.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value

                                Dim dblWasherThick As Double = Utils.GetThicknessOfWashersUnderHead(objBoltShape, lLenWasher)

                                Dim dWasherDiam As Double = Utils.GetDiameterOfWashersUnderHead(objBoltShape, lLenWasher)

                                Dim dHeadDiam As Double = 0.0
                                Dim dHeadThick As Double = 0.0

                                If dWasherDiam > 0 Then
                                    ' The counterbore is 1.2 times the washer diameter, so a
                                    ' 10 mm washer gives a 12 mm bore. Its depth is head
                                    ' height plus washer thickness.
                                    dHeadDiam = oUnitUtils.ConvertUnits(objBoltShape.page, dWasherDiam, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit) * (1.2)
                                    dHeadThick = oUnitUtils.ConvertUnits(objBoltShape.page, m_dblK, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
                                    m_dblDepthHole = m_dblK
                                Else
                                    m_dblDepthHole = m_dblK
                                    ' Without washers, the bore is sized on m_dblS times 1.2.
                                    dHeadDiam = oUnitUtils.ConvertUnits(objBoltShape.page, m_dblS, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit) * (1.2)
                                    dHeadThick = oUnitUtils.ConvertUnits(objBoltShape.page, m_dblK, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)
                                End If

                                ' This extends the reach used by the last and intermediate
                                ' distance checks by head and washer thickness. Parts further
                                ' down the screw stay within reach once the head sits inside a
                                ' counterbore.
                                dblLengthScrew += dHeadThick + dblWasherThick

                                If bHoleLenAsScrew = False Then
                                    HoleUtils.addThroughCBoreHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dHeadDiam, dHeadThick + dblWasherThick, dblTollHoleDia1, (iTollIdx1), bIsInch)
                                Else
                                    ' The blind counterbore depth adds the head height, so the
                                    ' shank still gets the full screw length below the bore.
                                    HoleUtils.addCBoreHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dHeadDiam, dHeadThick + dblWasherThick, dblTollHoleDia1, (iTollIdx1), objHoleDepth + dHeadThick, bIsInch)
                                End If

                                Dim iCount As Integer

                                'remove the all ray result inside the same object; expected the last
                                For iCount = cColl.Count To 1 Step -1
                                    Dim RayRes As ICADApi.IZRayTestResult
                                    RayRes = cColl.Item(iCount)
                                    If RayRes.HitElement.Id = cIZRayResult.HitElement.Id Then
                                        cColl.Remove(iCount)
                                    End If
                                Next

                            Else
                                Dim dHeadDia As Double
                                dHeadDia = oUnitUtils.ConvertUnits(objBoltShape.page, m_dblS, ICAOCommon.UnitUtils.ICUnit.ic_Meter, m_iUnit)


                                If bHoleLenAsScrew = False Then
                                    ' The countersink angle is fixed at 90 degrees, and the
                                    ' head diameter is m_dblS with no extra factor.
                                    HoleUtils.addThroughCSinkHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dHeadDia, 90, dblTollHoleDia1, (iTollIdx1), bIsInch)
                                Else
                                    HoleUtils.addCSinkHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dHeadDia, 90, dblTollHoleDia1, (iTollIdx1), objHoleDepth, bIsInch)
                                End If

                                Dim iCount As Integer

                                'remove the all ray result inside the same object; expected the last
                                For iCount = cColl.Count To 1 Step -1
                                    Dim RayRes As ICADApi.IZRayTestResult
                                    RayRes = cColl.Item(iCount)
                                    If RayRes.HitElement.Id = cIZRayResult.HitElement.Id Then
                                        cColl.Remove(iCount)
                                    End If
                                Next

                            End If

                    End Select

                End If
            End If

            ' The intermediate holes are looked for in the hits before the last part's (all when it has none).
            iHoleLast = cColl.Count
            If iHoleLastType > 0 Then 'Foro di arrivo
                'Ricerco il foro più vicino all'asse della vite
                'come prima parallelo alla proiezione della vite in quanto la vite ha verso risultante
                'e ora e' indispensabile indicare l'ultimo foro

                For iOrdPos = cColl.Count To 1 Step -1
                    cIZRayResult = cColl.Item(iOrdPos)

                    ' Hits whose direction does not match the bolt axis are skipped, so faces
                    ' hit at an angle are not cut.
                    If Not (HoleUtils.VerifyHoleDirection(cIZRayResult, cBoltPartAxis, objBoltShape.application.activePage)) Then
                        Continue For
                    End If

                    'da qua parti il punto principale della vite, questo mi serve nel caso devo eseguire piu tagli, se 
                    'no una volta solo è sufficente
                    HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResult, dQX, dQY, dQZ)

                    ' From here on, dQX, dQY and dQZ hold the hit position, not the rotation
                    ' axis.
                    distance = Math.Sqrt(Math.Pow(dScrewX - dQX, 2) + Math.Pow(dScrewY - dQY, 2) + Math.Pow(dScrewZ - dQZ, 2))

                    Debug.Print(cIZRayResult.HitElement.Name)

                    'check if Last Hole in this Point is if second Symplehole generated from first
                    If distance <= dblLengthScrew Then


                        ' If the hit just before this one is on the same part and also within
                        ' reach, it is used instead. That starts the hole at the part face
                        ' nearer the screw point rather than at the far face.
                        If iOrdPos > 1 Then
                            Dim cIZRayResult2 As ICADApi.IZRayTestResult
                            cIZRayResult2 = cColl.Item(iOrdPos - 1)

                            If cIZRayResult2.HitElement.Id = cIZRayResult.HitElement.Id Then
                                HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResult2, dQX, dQY, dQZ)

                                distance = Math.Sqrt(Math.Pow(dScrewX - dQX, 2) + Math.Pow(dScrewY - dQY, 2) + Math.Pow(dScrewZ - dQZ, 2))

                                If distance <= dblLengthScrew Then
                                    cIZRayResult = cColl.Item(iOrdPos - 1)
                                    iOrdPos = iOrdPos - 1
                                End If
                            End If


                        End If
                    Else
                        Continue For
                    End If

                    'assegno il secondo puntatore guid
                    iHolesToCut(1) = cIZRayResult.HitElement.Id
                    lLastPartID = cIZRayResult.HitElement.Id
                    If iHoleLastType > 0 Then
                        Select Case iHoleLastType
                            Case 1 'SimpleHole
                                If bHoleLenAsScrew = False Then
                                    HoleUtils.addThroughSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dblTollHoleDia3, iTollIdx3, bIsInch, False)
                                Else
                                    Dim ratioHoleDepth As Double
                                    ' The blind depth is the part of the screw reach left past
                                    ' this face, rounded to two decimals. For example, a reach
                                    ' of 30 with the face at 22 gives a depth of 8.
                                    ratioHoleDepth = Math.Round(dblLengthScrew - distance, 2)
                                    HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dblTollHoleDia3, iTollIdx3, ratioHoleDepth, False, 0, bIsInch, True, False, False)
                                End If

                            Case 4 'Thread
                                Dim dThreadPitch As Double

                                dThreadPitch = objAreaQueryResolution

                                Dim bIsRightScrew As Boolean = False

                                If iTollIdx3 = 0 Then bIsRightScrew = True  'Right Screw tolleranza Media

                                If bIsInch = False Then
                                    'I can change the value of screw lenght
                                    'decide if write custom pitch or not
                                    dThreadPitch = DataUtils.getPassoFilettoValue(objHoleDia, iTollIdx3)
                                End If

                                If bHoleLenAsScrew = False Then
                                    HoleUtils.addThroughSimpleHoleThreadToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dThreadPitch, bIsInch, bIsRightScrew, False)
                                Else
                                    Dim ratioHoleDepth As Double
                                    ratioHoleDepth = Math.Round(dblLengthScrew - distance, 2)
                                    HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dThreadPitch, 0, ratioHoleDepth, True, ratioHoleDepth, bIsInch, True, bIsRightScrew, False)
                                End If
                            Case 5 'Tap 
                                Dim dThreadPitch As Double

                                dThreadPitch = objAreaQueryResolution

                                Dim bIsRightScrew As Boolean = False

                                If iTollIdx3 = 0 Then bIsRightScrew = True  'Right Screw tolleranza Media

                                If bIsInch = False Then
                                    'I can change the value of screw lenght
                                    'decide if write custom pitch or not
                                    dThreadPitch = DataUtils.getPassoFilettoValue(objHoleDia, iTollIdx3)

                                End If
                                'experimental impact on output to fix SF screw cut (non toolkit cut)
                                Dim dExpLen As Double = Math.Round((dblLengthScrew - distance), 2)
                                ' A tapped hole is drilled 3.5 pitches deeper than the thread.
                                ' For example, an 8 mm thread with a 1.25 pitch gives 8 +
                                ' 4.375 = 12.375.
                                Dim dExpDiam As Double = dExpLen + (dThreadPitch * 3.5)
                                HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dThreadPitch, 0, dExpDiam, True, dExpLen, bIsInch, False, bIsRightScrew, False)

                        End Select
                    End If

                    iHoleLast = iOrdPos - 1

                    Exit For
                Next
            End If

            If iHoleInterType > 0 Then 'Foro di arrivo/partenza

                'Ricerco gli eventuali fori d'intersezione
                For iNoBoolean = 1 To iHoleLast
                    cIZRayResult = cColl.Item(iNoBoolean)

                    bOnlyClearHole = False

                    If Not (HoleUtils.VerifyHoleDirection(cIZRayResult, cBoltPartAxis, objBoltShape.application.activePage)) Then
                        Continue For
                    End If

                    If cIZRayResult.HitElement.Id = lLastPartID Then
                        Continue For
                    End If

                    ''Per non modificare il comportamento rispetto alla versione monofaccia
                    ''vado a sentire se gia ho individuato fori
                    ''di arrivo/partenza
                    If Not (bOnlyClearHole) Then

                        ' ------------ Check screw Last

                        'check if in the point of holes, there is a Screw
                        HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResult, dQX, dQY, dQZ)

                        distance = Math.Sqrt(Math.Pow(dScrewX - dQX, 2) + Math.Pow(dScrewY - dQY, 2) + Math.Pow(dScrewZ - dQZ, 2))

                        Debug.Print(cIZRayResult.HitElement.Name)


                        If distance <= dblLengthScrew Then

                            Debug.Print(cIZRayResult.HitElement.Name)

                            Debug.Print(cIZRayResult.HitPoint.Z * 1000) 'Distanza dalla faccia precedente

                            'Ora ho trovato l'oggetto di interesse,ora individuo la faccia di partenza,
                            'cerco nell'arrays la prima faccia corrispondente a quell'oggetto di interesse
                            'completo l'arrays delle facce, in quanto dopo la prima faccia potrebbe esserci
                            'anche la seconda

                            iHolesToCut(iNoBoolean) = cIZRayResult.HitElement.Id

                            HoleUtils.GetRayResultGlobalPosition(objBoltShape.application.activepage, cIZRayResult, dQX, dQY, dQZ)

                            Select Case iHoleInterType
                                Case 1 'Simple Hole

                                    ' if bHoleLenAsScrew false mean through
                                    If bHoleLenAsScrew = False Then
                                        HoleUtils.addThroughSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dblTollHoleDia2, iTollIdx2, bIsInch, False)
                                    Else
                                        Dim ratioHoleDepth As Double
                                        ratioHoleDepth = Math.Round(dblLengthScrew - distance, 2)
                                        HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dblTollHoleDia2, iTollIdx2, ratioHoleDepth, False, 0, bIsInch, True, False, False)
                                    End If

                                Case 4 'thread

                                    Dim dThreadPitch As Double

                                    dThreadPitch = objAreaQueryResolution

                                    Dim bIsRightScrew As Boolean = False

                                    If iTollIdx2 = 0 Then bIsRightScrew = True 'Right Screw tolleranza Media

                                    If bIsInch = False Then
                                        'I can change the value of screw lenght
                                        'decide if write custom pitch or not
                                        dThreadPitch = DataUtils.getPassoFilettoValue(objHoleDia, iTollIdx2)
                                    End If

                                    If bHoleLenAsScrew = False Then

                                        HoleUtils.addThroughSimpleHoleThreadToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dThreadPitch, bIsInch, bIsRightScrew, False)
                                    Else
                                        Dim ratioHoleDepth As Double
                                        ratioHoleDepth = Math.Round(dblLengthScrew - distance, 2)
                                        HoleUtils.addSimpleHoleToPart(cIZRayResult, objBoltShape, cIZElem, objHoleDia, dThreadPitch, 0, ratioHoleDepth, True, ratioHoleDepth, bIsInch, True, bIsRightScrew, False)
                                    End If

                            End Select
                        End If
                    End If
                Next
            End If

        End If
        ' The collection is emptied before release, whether or not the ray test succeeded.
        cColl.Clear()
        cColl = Nothing

        Return bToolReturn

    End Function

#End Region

End Class
