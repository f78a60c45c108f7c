' Cuts holes for a fastener into the part its axis passes through, and finds along that axis which
' parts to drill and what the bolt meets. Each add function resolves the ray result's hit element
' to a tree shape and a part. It fills a Holes object (simple, CBore, CSink or CDrill) tagged with
' the screw element's Id, reuses the hole already in the part under that Id or creates one, and
' places it at the ray hit on the surface normal or by the matrix GetHoleMatrix derives from the
' screw. The ray-test functions start a ray from the fastener's global placement, opposite its
' normal, filter hits by direction and by the fastener's own parts, and append IZRayTestResult
' objects to a caller's Collection. The global position and direction helpers take hit points from
' metres into page units through each element's transform to global. The rest walks the shape tree
' for tagged holes, mirror flags or global placements.
Imports Fasteners.Utils.Logger
Imports System.Math
Imports IronCADCOMInterop
Imports IPROStartMain.IPROUtils
Imports INILIB

''' <summary>
''' As a VB Module all members are shared and every Public one is callable from the project without
''' qualification; there are no fields, so no state survives between calls and each function works
''' only on its arguments and the document they reach.
''' </summary>
Module HoleUtils
    ''' <summary>
    ''' Returns the threaded through hole in the part hit by cZrayResult, reused or new, or Nothing
    ''' when the hit part is objShapeFastener itself. The hole carries the screw element's Id, so a
    ''' second call for the same screw finds it with getHoleInPartUsingUniqueID instead of cutting
    ''' another. bUseScrewPosition picks the source of the placement: False takes the ray's hit
    ''' point and surface normal, True takes the screw's own placement expressed in the hit part by
    ''' GetHoleMatrix.
    ''' </summary>
    Public Function addThroughSimpleHoleThreadToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement, ByVal dblDiam As Double, ByVal dPitch As Double, ByVal bIsImperial As Boolean, ByVal bCreateCallout As Boolean, ByVal bUseScrewPosition As Boolean) As Object

        Dim holeSimple As New Holes.HoleSimple
        ' triPart is the tree shape of the hit part, triHolePart its instance shape that receives
        ' the hole, and triHoleShape the hole shape that ends up returned.
        Dim triPart, triHolePart, triHoleShape As Object

        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double
        Dim dAngle As Double
        Dim dTX As Double
        Dim dTY As Double
        Dim dTZ As Double

        Dim lngID As Long

        ' This Id is the key tying hole to screw: it is written to HoleID below and searched for
        ' again on the next call, so it has to stay the same for the screw element between calls.
        lngID = cIZScrewElement.Id

        ' The return value stays Nothing on the path where the hit part is the fastener itself.
        addThroughSimpleHoleThreadToPart = Nothing

        ' Only the screw-position branch fills this matrix; it is applied again whole when the
        ' hole is placed near the end.
        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = Nothing

        If bUseScrewPosition = False Then

            'metodo originale basato su posizione dello schermo
            Dim cuniUnitUtils As New ICAOCommon.UnitUtils

            ' HitPoint comes in metres; each coordinate is taken into the page's unit system so
            ' the target position uses the same units as the rest of the placement values.
            dTX = cuniUnitUtils.ConvertUnits(objShapeFastener.page, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTY = cuniUnitUtils.ConvertUnits(objShapeFastener.page, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTZ = cuniUnitUtils.ConvertUnits(objShapeFastener.page, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

            Dim dNX, dNY, dNZ As Double


            dNX = cZrayResult.NormalDirection.X
            dNY = cZrayResult.NormalDirection.Y
            dNZ = cZrayResult.NormalDirection.Z

            Dim cVecThroughHole As New ICAOCommon.ICVector4d
            Dim cVecPosition As New ICAOCommon.ICVector4d
            Dim cVecNormal As New ICAOCommon.ICVector4d

            ' The hole's own axis is +Z, and the rotation built below turns it onto the hit
            ' surface normal; for example a normal of (1,0,0) gives a quarter turn about the Y
            ' axis.
            cVecThroughHole.SetPosition(0.0#, 0.0#, 1.0#)
            cVecPosition.SetPosition(0.0#, 0.0#, 0.0#)
            ' Normalizing keeps only the direction of the normal, so its length reported by the
            ' ray test does not matter.
            cVecNormal.SetPosition(dNX, dNY, dNZ)

            cVecNormal.Normalize()

            Dim cMatTH As New ICAOCommon.ICMatrix4d

            ' Both point arguments are the origin, so the matrix holds only a rotation; the
            ' translation is handled on its own through dTX, dTY and dTZ.
            cMatTH.SetRotationFromPtAndVecToPtAndVec(cVecPosition, cVecThroughHole, cVecPosition, cVecNormal)
            cMatTH.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dAngle)

        Else


            'profondita di avvitamento della vite
            '-------------------------------------------
            'metodo secondo matrice di trasformazione
            icHoleMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)

            ' In this branch the translation and angle-axis are split out of the hole matrix only
            ' for the moved-check below; positioning later applies icHoleMatrix itself.
            Dim cZMatVector As ICApiIronCAD.ZMathVector = New ICApiIronCAD.ZMathVector

            Dim dX11 As Double
            Dim dY11 As Double
            Dim dZ11 As Double

            ' The translation is treated as metres and converted to page units just like the hit
            ' point in the other branch.
            icHoleMatrix.GetTranslation(dX11, dY11, dZ11)
            icHoleMatrix.GetRotationAngleAxis(dAngle, cZMatVector)

            Dim cuniUnitUtils As New ICAOCommon.UnitUtils

            dTX = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dX11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTY = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dY11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTZ = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dZ11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

            dAngle = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dAngle, ICAOCommon.UnitUtils.ICUnit.icDegrees, ICAOCommon.UnitUtils.ICUnit.icRadians)

            dAxisX = cZMatVector.X
            dAxisY = cZMatVector.Y
            dAxisZ = cZMatVector.Z

        End If


        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.application.activepage, cZrayResult.HitElement)

        ' The hit element is mapped to its tree shape on the active page, and that tree shape's
        ' InstanceShape is the part that receives the hole.
        triHolePart = triPart.InstanceShape


        ' A hit on the fastener itself builds nothing: the empty Then branch skips all the work
        ' and the function returns Nothing.
        If triHolePart Is objShapeFastener Then
        Else

            holeSimple.IsImperial = bIsImperial
            holeSimple.MaxHitNumberInRayTest = 100

            holeSimple.isThrough = True     'internamente lunghezza alta senza tocco altro
            holeSimple.isThread = True      'il foro e' filettato

            holeSimple.Diameter = dblDiam

            ' Code is the diameter as text with a dot decimal separator whatever the current
            ' culture; for example 8.5 formatted as "8,5" under a comma culture becomes "8.5".
            holeSimple.Code = dblDiam.ToString.Replace(",", ".").Trim
            ' A through hole gets the fixed depth 10, and the thread runs its full length because
            ' ThreadDepth copies Depth on the next line.
            holeSimple.Depth = 10
            holeSimple.ThreadDepth = holeSimple.Depth
            holeSimple.ThreadPitch = dPitch

            holeSimple.HoleID = lngID

            ' Explicit callout: integer part of the diameter, then the pitch, with an M prefix
            ' only for metric. For example dblDiam 8.5 and pitch 1.25 give "M8 x 1.25" when metric
            ' and "8 x 1.25" when imperial.
            If bCreateCallout = True Then

                holeSimple.CalloutP = bCreateCallout
                holeSimple.isCallout = bCreateCallout
                Dim svalue As String
                svalue = ""
                If bIsImperial = False Then
                    svalue = "M"
                End If
                holeSimple.Callout = svalue + Int(dblDiam).ToString + " x " + dPitch.ToString.Replace(",", ".")


            Else
                'estraggo dalla registry il valore del callout
                holeSimple.isCallout = GetSetting("IronPROXT-Holes", "Holes", "Callout", 0)


                ' GetSetting reads the per-user VB application setting and falls back to 0, so
                ' with nothing stored isCallout ends False and no callout text is set; CalloutP
                ' stays False on this path in any case.
                holeSimple.CalloutP = False

                If holeSimple.isCallout = True Then

                    Dim svalue As String
                    svalue = ""
                    If bIsImperial = False Then
                        svalue = "M"
                    End If
                    ' The stored-setting callout has no pitch; an 8.5 metric hole gets "M8".
                    holeSimple.Callout = svalue + Int(dblDiam).ToString

                End If

            End If


            ' Threads per inch are one inch in page units divided by the pitch; if
            ' InchesToPageUnits gives 25.4 on a millimetre page, a pitch of 1.27 gives 20.
            If bIsImperial = True Then
                holeSimple.ThreadPerInch = InchesToPageUnits(triHolePart.Page, 1) / dPitch
            End If


            ' Only direct children of triPart are searched, and only subtractive turn shapes
            ' tagged with this Id match; Nothing means no hole from this screw exists in the part
            ' yet.
            triHoleShape = getHoleInPartUsingUniqueID(triPart, lngID)


            If triHoleShape Is Nothing Then
                triHoleShape = holeSimple.CreateInPart(triHolePart)
            Else

                'controllo se l'oggetto risulta spostato rispetto a quello inserito inizialmente
                'se e' spostato ne creo un altro uguale allo stesso posto


                Dim bIsMoved As Boolean = False

                Dim dX4 As Double
                Dim dY4 As Double
                Dim dZ4 As Double

                Dim dAxisX2 As Double
                Dim dAxisY2 As Double
                Dim dAxisZ2 As Double
                Dim dAngle2 As Double

                ' The existing hole's current placement is read back and compared with the target
                ' coordinate by coordinate at a tolerance of 0.01; an existing x of 10.000 against
                ' a target of 10.005 keeps the hole, against 10.020 it counts as moved.
                GetShapePosition(triHoleShape, dX4, dY4, dZ4)
                GetShapeRotation(triHoleShape, dAxisX2, dAxisY2, dAxisZ2, dAngle2)

                If Math.Abs(dX4 - dTX) > 0.01 Or Math.Abs(dY4 - dTY) > 0.01 Or Math.Abs(dZ4 - dTZ) > 0.01 Then
                    bIsMoved = True
                End If

                ' Rotation is compared only when the position matched, with the same 0.01
                ' tolerance on each axis component and on the angle.
                If bIsMoved = False Then
                    If Math.Abs(dAxisX2 - dAxisX) > 0.01 Or Math.Abs(dAxisY2 - dAxisY) > 0.01 Or Math.Abs(dAxisZ2 - dAxisZ) > 0.01 Or Math.Abs(dAngle2 - dAngle) > 0.01 Then
                        bIsMoved = True
                    End If
                End If

                ' A moved hole is not edited: a second hole with the same Id is created for the
                ' target placement, and the earlier one stays in the part.
                If bIsMoved = True Then
                    triHoleShape = holeSimple.CreateInPart(triHolePart)
                End If

            End If

            'posiziono il foro alla giusta posizione
            'assegnare lateralita
            If bUseScrewPosition = False Then

                SetShapePosition(triHoleShape, dTX, dTY, dTZ)
                SetShapeRotation(triHoleShape, dAxisX, dAxisY, dAxisZ, dAngle)

                ' isTShapeMirrored gives the first nonzero mirror value found on the part or any
                ' of its ancestors, and that same value is handed to mirror; zero leaves the hole
                ' as placed.
                Dim i As Integer = isTShapeMirrored(triPart)
                If i Then
                    triHoleShape.mirror(i)
                End If

            Else
                'posizione secondo matrice
                Dim tgSon As Object = XFormShapeToTreeShape(triPart.ChildShapes, triHoleShape)


                ' In matrix mode the hole is needed as a scene element: its tree shape is looked
                ' up among the part's children, converted to an IZElement and given the hole
                ' matrix as its position transform. If either lookup yields Nothing, the hole
                ' keeps the placement it already had.
                If Not tgSon Is Nothing Then


                    Dim cIZEl0 As ICApiIronCAD.IZElement

                    cIZEl0 = XFormTShapeToIZElement(tgSon)

                    If Not cIZEl0 Is Nothing Then
                        Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                        cIZSShape0 = cIZEl0
                        cIZSShape0.SetPositionTransform(icHoleMatrix)

                    End If

                End If

            End If

            SetHoleMoveBehavior(triHoleShape)

            triHoleShape.Update()
            triHolePart.Update()


            ' After the hole and part updates, the first shape of the part's first history
            ' component is updated and then the page; these collection indices are 1-based, unlike
            ' the 0-based IZArray indices in the ray tests.
            triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()

            SetHoleMoveBehavior(triHoleShape)

            triHolePart.Page.Update()

            holeSimple = Nothing

            ' The Holes object only carries parameters into CreateInPart; what the caller receives
            ' is the hole shape in the document.
            addThroughSimpleHoleThreadToPart = triHoleShape


        End If


    End Function

    ''' <summary>
    ''' Blind counterpart of the threaded through hole: depth comes from dblLen, the thread is
    ''' optional, and an unthreaded hole takes a tolerance instead. dPitch has two meanings, thread
    ''' pitch when bThread is True and tolerance value for HToll when it is False, with iTollIdx as
    ''' the tolerance index. Returns the hole shape, or Nothing when the hit part is the fastener
    ''' itself.
    ''' </summary>
    Public Function addSimpleHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                     ByVal dblDiam As Double, ByVal dPitch As Double, ByVal iTollIdx As Integer, ByVal dblLen As Double,
                                     ByVal bThread As Boolean, ByVal dThreadLen As Double,
                                     ByVal bIsImperial As Boolean, ByVal bFlat As Boolean, ByVal bCreateCallout As Boolean, ByVal bUseScrewPosition As Boolean) As Object
        Dim holeSimple As New Holes.HoleSimple
        Dim triPart, triHolePart, triHoleShape As Object

        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double
        Dim dAngle As Double
        Dim dAngX As Double
        Dim dTX As Double
        Dim dTY As Double
        Dim dTZ As Double

        Dim lngID As Long

        lngID = cIZScrewElement.Id

        addSimpleHoleToPart = Nothing

        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = Nothing

        ' Both placement modes compute the target position and rotation exactly as in
        ' addThroughSimpleHoleThreadToPart.
        If bUseScrewPosition = False Then

            'metodo originale basato su posizione dello schermo
            Dim cuniUnitUtils As New ICAOCommon.UnitUtils

            dTX = cuniUnitUtils.ConvertUnits(objShapeFastener.page, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTY = cuniUnitUtils.ConvertUnits(objShapeFastener.page, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTZ = cuniUnitUtils.ConvertUnits(objShapeFastener.page, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

            Dim dNX, dNY, dNZ As Double


            dNX = cZrayResult.NormalDirection.X
            dNY = cZrayResult.NormalDirection.Y
            dNZ = cZrayResult.NormalDirection.Z

            Dim cVecThroughHole As New ICAOCommon.ICVector4d
            Dim cVecPosition As New ICAOCommon.ICVector4d
            Dim cVecNormal As New ICAOCommon.ICVector4d

            cVecThroughHole.SetPosition(0.0#, 0.0#, 1.0#)
            cVecPosition.SetPosition(0.0#, 0.0#, 0.0#)
            cVecNormal.SetPosition(dNX, dNY, dNZ)

            cVecNormal.Normalize()

            Dim cMatTH As New ICAOCommon.ICMatrix4d

            cMatTH.SetRotationFromPtAndVecToPtAndVec(cVecPosition, cVecThroughHole, cVecPosition, cVecNormal)
            cMatTH.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dAngle)

        Else


            'profondita di avvitamento della vite
            '-------------------------------------------
            'metodo secondo matrice di trasformazione
            icHoleMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)

            Dim cZMatVector As ICApiIronCAD.ZMathVector = New ICApiIronCAD.ZMathVector

            Dim dX11 As Double
            Dim dY11 As Double
            Dim dZ11 As Double

            icHoleMatrix.GetTranslation(dX11, dY11, dZ11)
            icHoleMatrix.GetRotationAngleAxis(dAngle, cZMatVector)

            Dim cuniUnitUtils As New ICAOCommon.UnitUtils

            dTX = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dX11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTY = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dY11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTZ = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dZ11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

            dAngle = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dAngle, ICAOCommon.UnitUtils.ICUnit.icDegrees, ICAOCommon.UnitUtils.ICUnit.icRadians)

            dAxisX = cZMatVector.X
            dAxisY = cZMatVector.Y
            dAxisZ = cZMatVector.Z

        End If

        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.Application.Activepage, cZrayResult.HitElement)

        'controllo che non sia la stessa
        triHolePart = triPart.InstanceShape

        If triHolePart Is objShapeFastener Then
            Exit Function
        End If


        'Imposto il piano di profondita' perpendicolare al foro
        If bFlat = True Then
            ' bFlat True gives a zero bottom angle; every other call gets the fixed 118 bottom
            ' angle.
            holeSimple.BottomAngle = 0.0#
        Else
            dAngX = 118.0  'impostato a gradi
            holeSimple.BottomAngle = dAngX
        End If

        ' dolSmusso stays 0.0, so Depth equals dblLen; dblLen 12 gives Depth 12.
        Dim dolSmusso As Double = 0.0

        holeSimple.IsImperial = bIsImperial
        holeSimple.isThrough = False
        holeSimple.isThread = bThread

        holeSimple.Diameter = dblDiam
        holeSimple.Code = dblDiam.ToString.Replace(",", ".").Trim

        'Smusso quotato a parte
        holeSimple.Depth = dblLen + dolSmusso

        holeSimple.HoleID = lngID

        ' Thread depth is independent of hole depth: dblLen 20 with dThreadLen 16 gives a 20-deep
        ' hole with 16 of thread.
        If bThread = True Then

            holeSimple.ThreadDepth = dThreadLen

            holeSimple.ThreadPitch = dPitch

            ' Same callout rules as the through version: "M8 x 1.25" when requested, otherwise the
            ' stored setting decides and the text has no pitch.
            If bCreateCallout = True Then

                holeSimple.CalloutP = bCreateCallout
                holeSimple.isCallout = bCreateCallout
                Dim svalue As String
                svalue = ""
                If bIsImperial = False Then
                    svalue = "M"
                End If
                holeSimple.Callout = svalue + Int(dblDiam).ToString + " x " + dPitch.ToString.Replace(",", ".")


            Else
                'estraggo dalla registry il valore del callout
                holeSimple.isCallout = GetSetting("IronPROXT-Holes", "Holes", "Callout", 0)


                holeSimple.CalloutP = False

                If holeSimple.isCallout = True Then

                    Dim svalue As String
                    svalue = ""
                    If bIsImperial = False Then
                        svalue = "M"
                    End If
                    holeSimple.Callout = svalue + Int(dblDiam).ToString

                End If

            End If
        Else
            ' Unthreaded path: dPitch is read as the hole tolerance and iTollIdx as its index, and
            ' no callout is set.
            holeSimple.HToll = dPitch
            holeSimple.TollID = iTollIdx
        End If

        ' Threads per inch are set only for threaded imperial holes, with the same
        ' inch-to-page-unit division as the through version.
        If bIsImperial = True And bThread = True Then
            holeSimple.ThreadPerInch = InchesToPageUnits(triHolePart.Page, 1) / dPitch
        End If

        ' Reuse and moved-check follow addThroughSimpleHoleThreadToPart: the same direct-child
        ' search, the same 0.01 tolerance, and a new hole when the old one differs.
        triHoleShape = getHoleInPartUsingUniqueID(triPart, lngID)

        If triHoleShape Is Nothing Then
            triHoleShape = holeSimple.CreateInPart(triHolePart)
        Else

            'controllo se l'oggetto risulta spostato rispetto a quello inserito inizialmente
            'se e' spostato ne creo un altro uguale allo stesso posto

            Dim bIsMoved As Boolean = False

            Dim dX4 As Double
            Dim dY4 As Double
            Dim dZ4 As Double

            Dim dAxisX2 As Double
            Dim dAxisY2 As Double
            Dim dAxisZ2 As Double
            Dim dAngle2 As Double

            GetShapePosition(triHoleShape, dX4, dY4, dZ4)
            GetShapeRotation(triHoleShape, dAxisX2, dAxisY2, dAxisZ2, dAngle2)

            If Math.Abs(dX4 - dTX) > 0.01 Or Math.Abs(dY4 - dTY) > 0.01 Or Math.Abs(dZ4 - dTZ) > 0.01 Then
                bIsMoved = True
            End If

            If bIsMoved = False Then
                If Math.Abs(dAxisX2 - dAxisX) > 0.01 Or Math.Abs(dAxisY2 - dAxisY) > 0.01 Or Math.Abs(dAxisZ2 - dAxisZ) > 0.01 Or Math.Abs(dAngle2 - dAngle) > 0.01 Then
                    bIsMoved = True
                End If
            End If

            If bIsMoved = True Then
                triHoleShape = holeSimple.CreateInPart(triHolePart)
            End If

        End If

        'posiziono il foro alla giusta posizione
        'assegnare lateralita
        If bUseScrewPosition = False Then

            SetShapePosition(triHoleShape, dTX, dTY, dTZ)
            SetShapeRotation(triHoleShape, dAxisX, dAxisY, dAxisZ, dAngle)

            Dim i As Integer = isTShapeMirrored(triPart)
            If i Then
                triHoleShape.mirror(i)
            End If

        Else

            'posizione secondo matrice
            Dim tgSon As Object = XFormShapeToTreeShape(triPart.ChildShapes, triHoleShape)


            If Not tgSon Is Nothing Then


                Dim cIZEl0 As ICApiIronCAD.IZElement

                cIZEl0 = XFormTShapeToIZElement(tgSon)

                If Not cIZEl0 Is Nothing Then
                    Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                    cIZSShape0 = cIZEl0
                    cIZSShape0.SetPositionTransform(icHoleMatrix)

                End If

            End If

        End If


        triHoleShape.Update()

        SetHoleMoveBehavior(triHoleShape)

        triHolePart.Update()

        ' An unthreaded hole stops after the hole and part updates and one move-behavior call; the
        ' history shape update, page update and second behavior call run only for threaded holes.
        If bThread = True Then
            triHoleShape.Update()
            triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()

            triHolePart.Page.Update()

            SetHoleMoveBehavior(triHoleShape)
        End If

        holeSimple = Nothing

        addSimpleHoleToPart = triHoleShape

    End Function


    ''' <summary>
    ''' Unthreaded through hole with a tolerance. It resolves the part before computing the
    ''' placement and leaves with Nothing when the hit element has no tree shape or the hit part is
    ''' the fastener itself; otherwise it returns the hole shape.
    ''' </summary>
    Public Function addThroughSimpleHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                               ByVal dblDiam As Double, ByVal dToll As Double, ByVal iTollIdx As Integer, ByVal bISImperial As Boolean, ByVal bUseScrewPosition As Boolean) As Object
        Dim lngID As Long
        Dim holeSimple As New Holes.HoleSimple
        Dim triPart, triHolePart, triHoleShape As Object

        Dim dAngle As Double
        Dim dAxisX As Double
        Dim dAxisY As Double
        Dim dAxisZ As Double
        Dim dTX As Double
        Dim dTY As Double
        Dim dTZ As Double

        lngID = cIZScrewElement.Id

        ' These vectors are filled only in hit-point mode; in screw-position mode they are created
        ' but stay as built.
        Dim cVecThroughHole As New ICAOCommon.ICVector4d
        Dim cVecPosition As New ICAOCommon.ICVector4d
        Dim cVecNormal As New ICAOCommon.ICVector4d

        addThroughSimpleHoleToPart = Nothing

        triPart = XformIZElementToTShape(objShapeFastener.Application.Activepage, cZrayResult.HitElement)
        ' A hit element with no tree shape on the active page ends the call before any hole
        ' parameter is set.
        If triPart Is Nothing Then
            Exit Function
        End If

        'controllo che non sia la stessa
        triHolePart = triPart.InstanceShape

        If triHolePart Is objShapeFastener Then
            Exit Function
        End If

        holeSimple.IsImperial = bISImperial
        holeSimple.MaxHitNumberInRayTest = 100
        holeSimple.isThrough = True

        holeSimple.Diameter = dblDiam
        holeSimple.Code = dblDiam.ToString.Replace(",", ".").Trim
        holeSimple.Depth = 10.0 'internamente lunghezza alta senza tocco altro

        ' dToll and iTollIdx go straight onto the hole; no thread property is set in this
        ' function.
        holeSimple.HToll = dToll
        holeSimple.HoleID = lngID
        holeSimple.TollID = iTollIdx

        Dim cMT As ICAOCommon.ICMatrix4d
        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = Nothing

        ' The same two placement modes as the other simple holes; cMT is assigned only in
        ' hit-point mode.
        if bUseScrewPosition = False Then

            'metodo originale basato su posizione dello schermo
            Dim cuniUnitUtils As New ICAOCommon.UnitUtils
            Dim dNX, dNY, dNZ As Double

            dTX = cuniUnitUtils.ConvertUnits(objShapeFastener.page,cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTY = cuniUnitUtils.ConvertUnits(objShapeFastener.page,cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTZ = cuniUnitUtils.ConvertUnits(objShapeFastener.page,cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

            dNX = cZrayResult.NormalDirection.X
            dNY = cZrayResult.NormalDirection.Y
            dNZ = cZrayResult.NormalDirection.Z

            cVecThroughHole.SetPosition(0.0#, 0.0#, 1.0#)
            cVecPosition.SetPosition(0.0#, 0.0#, 0.0#)

            cVecNormal.SetPosition(dNX, dNY, dNZ)
            cVecNormal.Normalize()

            cMT = New ICAOCommon.ICMatrix4d
            cMT.SetRotationFromPtAndVecToPtAndVec(cVecPosition, cVecThroughHole, cVecPosition, cVecNormal)
            cMT.GetAxisAndAngle(dAxisX, dAxisY, dAxisZ, dAngle)

        else

            'profondita di avvitamento della vite
            '-------------------------------------------
            'metodo secondo matrice di trasformazione
            icHoleMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)

            Dim cZMatVector As ICApiIronCAD.ZMathVector = New ICApiIronCAD.ZMathVector

            Dim dX11 As Double
            Dim dY11 As Double
            Dim dZ11 As Double

            icHoleMatrix.GetTranslation(dX11, dY11, dZ11)
            icHoleMatrix.GetRotationAngleAxis(dAngle, cZMatVector)

            Dim cuniUnitUtils As New ICAOCommon.UnitUtils

            dTX = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dX11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTY = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dY11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
            dTZ = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dZ11, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

            dAngle = cuniUnitUtils.ConvertUnits(objShapeFastener.page, dAngle, ICAOCommon.UnitUtils.ICUnit.icDegrees, ICAOCommon.UnitUtils.ICUnit.icRadians)

            dAxisX = cZMatVector.X
            dAxisY = cZMatVector.Y
            dAxisZ = cZMatVector.Z

        End If


        triHoleShape = getHoleInPartUsingUniqueID(triPart, lngID)


        If triHoleShape Is Nothing Then
            triHoleShape = holeSimple.CreateInPart(triHolePart)
        Else

            'controllo se l'oggetto risulta spostato rispetto a quello inserito inizialmente
            'se e' spostato ne creo un altro uguale allo stesso posto


            Dim bIsMoved As Boolean = False

            Dim dX4 As Double
            Dim dY4 As Double
            Dim dZ4 As Double

            Dim dAxisX2 As Double
            Dim dAxisY2 As Double
            Dim dAxisZ2 As Double
            Dim dANgle2 As Double

            GetShapePosition(triHoleShape, dX4, dY4, dZ4)
            GetShapeRotation(triHoleShape, dAxisX2, dAxisY2, dAxisZ2, dANgle2)

            If Math.Abs(dX4 - dTX) > 0.01 Or Math.Abs(dY4 - dTY) > 0.01 Or Math.Abs(dZ4 - dTZ) > 0.01 Then
                bIsMoved = True
            End If

            If bIsMoved = False Then
                If Math.Abs(dAxisX2 - dAxisX) > 0.01 Or Math.Abs(dAxisY2 - dAxisY) > 0.01 Or Math.Abs(dAxisZ2 - dAxisZ) > 0.01 Or Math.Abs(dANgle2 - dAngle) > 0.01 Then
                    bIsMoved = True
                End If
            End If

            If bIsMoved = True Then
                triHoleShape = holeSimple.CreateInPart(triHolePart)
            End If

        End If

        'posiziono il foro alla giusta posizione
        'assegnare lateralita
        if bUseScrewPosition = false Then
            ' In hit-point mode this function sets the move behavior once and makes no Update
            ' call; the refresh sequence below runs only in screw-position mode and only once the
            ' hole's scene element was found.
            SetShapePosition(triHoleShape, dTX, dTY, dTZ)
            SetShapeRotation(triHoleShape, dAxisX, dAxisY, dAxisZ, dAngle)

            Dim i As Integer = isTShapeMirrored(triPart)
            If i Then
                triHoleShape.mirror(i)
            End If

            SetHoleMoveBehavior(triHoleShape)
        else
            'posizione secondo matrice
            Dim tgSon As Object = XFormShapeToTreeShape(triPart.ChildShapes, triHoleShape)


            If Not tgSon Is Nothing Then


                Dim cIZEl0 As ICApiIronCAD.IZElement

                cIZEl0 = XFormTShapeToIZElement(tgSon)

                If Not cIZEl0 Is Nothing Then
                    Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                    cIZSShape0 = cIZEl0
                    cIZSShape0.SetPositionTransform(icHoleMatrix)

                    triHoleShape.Update()

                    SetHoleMoveBehavior(triHoleShape)

                    triHolePart.Update()
                    triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()
                    triHolePart.Page.Update()


                    SetHoleMoveBehavior(triHoleShape)

                End If

            End If
        End If


        cVecThroughHole = Nothing
        cVecPosition = Nothing
        cVecNormal = Nothing

        cMT = Nothing

        holeSimple = Nothing

        addThroughSimpleHoleToPart = triHoleShape

    End Function

    ''' <summary>
    ''' Counterbored through hole, always placed by the screw's matrix, with no hit-point mode.
    ''' dblDiamInc and dblLungInc become CounterDiameter and CounterDepth. Returns the hole shape,
    ''' or Nothing when the hit part is the fastener.
    ''' </summary>
    Public Function addThroughCBoreHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                              ByVal dblDiam As Double, ByVal dblDiamInc As Double, ByVal dblLungInc As Double,
                                              ByVal dToll As Double, ByVal iTollIdx As Integer, ByVal bIsImperial As Boolean) As Object


        Dim holeCBore As New Holes.HoleCBore
        Dim triPart, triHolePart, triHoleCBore As Object

        Dim lngID As Long

        lngID = cIZScrewElement.Id

        ' The matrix is computed before the part check, so GetHoleMatrix runs even when the call
        ' then returns Nothing.
        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)


        addThroughCBoreHoleToPart = Nothing

        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.application.activepage, cZrayResult.HitElement)

        triHolePart = triPart.InstanceShape


        If triHolePart Is objShapeFastener Then
            Exit Function
        End If


        holeCBore.IsImperial = bIsImperial
        holeCBore.isThrough = True     'internamente lunghezza alta senza tocco altro

        holeCBore.Diameter = dblDiam
        holeCBore.Code = dblDiam.ToString.Replace(",", ".").Trim
        holeCBore.Depth = 10.0 'internamente lunghezza altaSenza tocco

        holeCBore.HToll = dToll


        holeCBore.CounterDiameter = dblDiamInc
        holeCBore.CounterDepth = dblLungInc

        holeCBore.HoleID = lngID
        holeCBore.TollID = iTollIdx

        ' An existing hole with this screw's Id is reused as it is, with no moved-check; the
        ' current matrix is applied to it again below.
        triHoleCBore = getHoleInPartUsingUniqueID(triPart, lngID)

        If triHoleCBore Is Nothing Then
            triHoleCBore = holeCBore.CreateInPart(triHolePart)
        End If

        Dim tgSon As Object

        ' When the hole's tree shape or element cannot be found, neither the transform nor the
        ' updates nor the move behavior are applied, and the hole keeps its CreateInPart
        ' placement.
        tgSon = XFormShapeToTreeShape(triPart.ChildShapes, triHoleCBore)
        If Not tgSon Is Nothing Then

            Dim cIZEl0 As ICApiIronCAD.IZElement

            cIZEl0 = XFormTShapeToIZElement(tgSon)

            If Not cIZEl0 Is Nothing Then
                Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                cIZSShape0 = cIZEl0
                cIZSShape0.SetPositionTransform(icHoleMatrix)

                triHoleCBore.Update()

                SetHoleMoveBehavior(triHoleCBore)

                triHolePart.Update()
                triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()
                triHolePart.Page.Update()


                SetHoleMoveBehavior(triHoleCBore)

            End If

        End If


        holeCBore = Nothing

        addThroughCBoreHoleToPart = triHoleCBore

    End Function

    ''' <summary>
    ''' Blind counterbore: the same steps as addThroughCBoreHoleToPart, except that isThrough is
    ''' False and Depth is dblLen.
    ''' </summary>
    Public Function addCBoreHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                       ByVal dblDiam As Double, ByVal dblDiamInc As Double, ByVal dblLungInc As Double,
                                       ByVal dToll As Double, ByVal iTollIdx As Integer, ByVal dblLen As Double, ByVal bISImperial As Boolean) As Object

        Dim holeCBore As New Holes.HoleCBore
        addCBoreHoleToPart = Nothing

        Dim triPart, triHolePart, triHoleCBore As Object

        Dim lngID As Long
        lngID = cIZScrewElement.Id

        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)

        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.application.activepage, cZrayResult.HitElement)

        triHolePart = triPart.InstanceShape

        If triHolePart Is objShapeFastener Then
            Exit Function
        End If


        holeCBore.IsImperial = bISImperial
        holeCBore.isThrough = False

        holeCBore.Diameter = dblDiam
        holeCBore.Code = dblDiam.ToString.Replace(",", ".").Trim
        holeCBore.Depth = dblLen

        holeCBore.HToll = dToll

        holeCBore.CounterDiameter = dblDiamInc
        holeCBore.CounterDepth = dblLungInc

        holeCBore.HoleID = lngID
        holeCBore.TollID = iTollIdx


        triHoleCBore = getHoleInPartUsingUniqueID(triPart, lngID)

        If triHoleCBore Is Nothing Then
            triHoleCBore = holeCBore.CreateInPart(triHolePart)
        End If


        Dim tgSon As Object = XFormShapeToTreeShape(triPart.ChildShapes, triHoleCBore)

        If Not tgSon Is Nothing Then

            Dim cIZEl0 As ICApiIronCAD.IZElement

            cIZEl0 = XFormTShapeToIZElement(tgSon)

            If Not cIZEl0 Is Nothing Then
                Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                cIZSShape0 = cIZEl0
                cIZSShape0.SetPositionTransform(icHoleMatrix)

                triHoleCBore.Update()

                SetHoleMoveBehavior(triHoleCBore)

                triHolePart.Update()
                triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()
                triHolePart.Page.Update()


                SetHoleMoveBehavior(triHoleCBore)

            End If
        End If

        holeCBore = Nothing

        addCBoreHoleToPart = triHoleCBore
    End Function

    ''' <summary>
    ''' Through hole built by HoleCSink, placed by the screw matrix like the CBore ones; dblDiamInc
    ''' becomes CounterDiameter and dblAngInc CounterAngle. It is a Sub and returns no shape.
    ''' </summary>
    Public Sub addThroughCSinkHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                          ByVal dblDiam As Double, ByVal dblDiamInc As Double, ByVal dblAngInc As Double,
                                          ByVal dToll As Double, ByVal iTollIdx As Integer, ByVal bIsImperial As Boolean)

        Dim holeCSink As New Holes.HoleCSink
        Dim triPart, triHolePart, triHoleCSink As Object

        Dim lngID As Long

        lngID = cIZScrewElement.Id

        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)


        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.application.activepage, cZrayResult.HitElement)

        triHolePart = triPart.InstanceShape


        holeCSink.IsImperial = bIsImperial
        holeCSink.isThrough = True     'internamente lunghezza alta senza tocco altro

        holeCSink.Diameter = dblDiam
        holeCSink.Code = dblDiam.ToString.Replace(",", ".").Trim
        holeCSink.Depth = 10.0 'internamente lunghezza altaSenza tocco

        holeCSink.HToll = dToll


        holeCSink.CounterDiameter = dblDiamInc
        holeCSink.CounterAngle = dblAngInc


        holeCSink.HoleID = lngID
        holeCSink.TollID = iTollIdx

        triHoleCSink = getHoleInPartUsingUniqueID(triPart, lngID)

        If triHoleCSink Is Nothing Then
            triHoleCSink = holeCSink.CreateInPart(triHolePart)
        End If

        Dim tgSon As Object

        tgSon = XFormShapeToTreeShape(triPart.ChildShapes, triHoleCSink)
        If Not tgSon Is Nothing Then

            Dim cIZEl0 As ICApiIronCAD.IZElement

            cIZEl0 = XFormTShapeToIZElement(tgSon)

            If Not cIZEl0 Is Nothing Then
                Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                cIZSShape0 = cIZEl0
                cIZSShape0.SetPositionTransform(icHoleMatrix)

                triHoleCSink.Update()

                SetHoleMoveBehavior(triHoleCSink)

                triHolePart.Update()
                triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()
                triHolePart.Page.Update()


                SetHoleMoveBehavior(triHoleCSink)


            End If

        End If

    End Sub

    ''' <summary>
    ''' Blind version of addThroughCSinkHoleToPart, with Depth taken from dblLen and isThrough
    ''' False.
    ''' </summary>
    Public Sub addCSinkHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                  ByVal dblDiam As Double, ByVal dblDiamInc As Double, ByVal dblAngInc As Double,
                                  ByVal dToll As Double, ByVal iTollIdx As Integer, ByVal dblLen As Double, ByVal bIsImperial As Boolean)

        Dim holeCSink As New Holes.HoleCSink
        Dim triPart, triHolePart, triHoleCSink As Object

        Dim lngID As Long
        lngID = cIZScrewElement.Id
        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)

        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.application.activepage, cZrayResult.HitElement)

        triHolePart = triPart.InstanceShape


        holeCSink.IsImperial = bIsImperial
        holeCSink.isThrough = False

        holeCSink.Diameter = dblDiam
        holeCSink.Code = dblDiam.ToString.Replace(",", ".").Trim
        holeCSink.Depth = dblLen

        holeCSink.HToll = dToll

        holeCSink.CounterDiameter = dblDiamInc
        holeCSink.CounterAngle = dblAngInc

        holeCSink.HoleID = lngID
        holeCSink.TollID = iTollIdx


        triHoleCSink = getHoleInPartUsingUniqueID(triPart, lngID)

        If triHoleCSink Is Nothing Then
            triHoleCSink = holeCSink.CreateInPart(triHolePart)
        End If


        Dim tgSon As Object = XFormShapeToTreeShape(triPart.ChildShapes, triHoleCSink)

        If Not tgSon Is Nothing Then

            Dim cIZEl0 As ICApiIronCAD.IZElement

            cIZEl0 = XFormTShapeToIZElement(tgSon)

            If Not cIZEl0 Is Nothing Then
                Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                cIZSShape0 = cIZEl0
                cIZSShape0.SetPositionTransform(icHoleMatrix)

                triHoleCSink.Update()

                SetHoleMoveBehavior(triHoleCSink)

                triHolePart.Update()
                triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()
                triHolePart.Page.Update()


                SetHoleMoveBehavior(triHoleCSink)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Through hole built by HoleCDrill with CounterDiameter, CounterAngle and CounterDepth from
    ''' dblDiamInc, dblAngInc and dblHInc, placed by the screw matrix. IsImperial is left as the
    ''' object was created.
    ''' </summary>
    Public Sub addThroughCDrillHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                          ByVal dblDiam As Double, ByVal dblDiamInc As Double, ByVal dblHInc As Double, ByVal dblAngInc As Double,
                                          ByVal dToll As Double, ByVal iTollIdx As Integer)

        Dim holeCDrill As New Holes.HoleCDrill
        Dim triPart, triHolePart, triHoleCDrill As Object

        Dim lngID As Long
        lngID = cIZScrewElement.Id

        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)


        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.Application.Activepage, cZrayResult.HitElement)

        triHolePart = triPart.InstanceShape


        holeCDrill.isThrough = True     'internamente lunghezza alta senza tocco altro

        holeCDrill.Diameter = dblDiam
        holeCDrill.Code = dblDiam.ToString.Replace(",", ".").Trim
        holeCDrill.Depth = 10.0 'internamente lunghezza altaSenza tocco

        holeCDrill.HToll = dToll

        holeCDrill.CounterDiameter = dblDiamInc
        holeCDrill.CounterAngle = dblAngInc
        holeCDrill.CounterDepth = dblHInc

        holeCDrill.HoleID = lngID
        holeCDrill.TollID = iTollIdx

        triHoleCDrill = getHoleInPartUsingUniqueID(triPart, lngID)

        If triHoleCDrill Is Nothing Then
            triHoleCDrill = holeCDrill.CreateInPart(triHolePart)
        End If

        Dim tgSon As Object

        tgSon = XFormShapeToTreeShape(triPart.ChildShapes, triHoleCDrill)
        If Not tgSon Is Nothing Then

            Dim cIZEl0 As ICApiIronCAD.IZElement

            cIZEl0 = XFormTShapeToIZElement(tgSon)

            If Not cIZEl0 Is Nothing Then
                Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                cIZSShape0 = cIZEl0
                cIZSShape0.SetPositionTransform(icHoleMatrix)

                triHoleCDrill.Update()

                SetHoleMoveBehavior(triHoleCDrill)

                triHolePart.Update()
                triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()
                triHolePart.Page.Update()


                SetHoleMoveBehavior(triHoleCDrill)


            End If

        End If

    End Sub

    ''' <summary>
    ''' Blind version of addThroughCDrillHoleToPart, with Depth taken from dblLen.
    ''' </summary>
    Public Sub addCDrillHoleToPart(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal objShapeFastener As Object, ByVal cIZScrewElement As ICApiIronCAD.IZElement,
                                   ByVal dblDiam As Double, ByVal dblDiamInc As Double, ByVal dblHInc As Double, ByVal dblAngInc As Double,
                                   ByVal dToll As Double, ByVal iTollIdx As Integer, ByVal dblLen As Double)

        Dim holeCDrill As New Holes.HoleCDrill
        Dim triPart, triHolePart, triHoleCDrill As Object

        Dim lngID As Long
        lngID = cIZScrewElement.Id
        Dim icHoleMatrix As ICApiIronCAD.IZMathMatrix = GetHoleMatrix(cZrayResult.HitElement, cIZScrewElement)


        'prendo la parte selezionata
        triPart = XformIZElementToTShape(objShapeFastener.Application.Activepage, cZrayResult.HitElement)

        triHolePart = triPart.InstanceShape


        holeCDrill.isThrough = False

        holeCDrill.Diameter = dblDiam
        holeCDrill.Code = dblDiam.ToString.Replace(",", ".").Trim
        holeCDrill.Depth = dblLen

        holeCDrill.HToll = dToll

        holeCDrill.CounterDiameter = dblDiamInc
        holeCDrill.CounterAngle = dblAngInc
        holeCDrill.CounterDepth = dblHInc

        holeCDrill.HoleID = lngID
        holeCDrill.TollID = iTollIdx


        triHoleCDrill = getHoleInPartUsingUniqueID(triPart, lngID)

        If triHoleCDrill Is Nothing Then
            triHoleCDrill = holeCDrill.CreateInPart(triHolePart)
        End If


        Dim tgSon As Object = XFormShapeToTreeShape(triPart.ChildShapes, triHoleCDrill)

        If Not tgSon Is Nothing Then

            Dim cIZEl0 As ICApiIronCAD.IZElement

            cIZEl0 = XFormTShapeToIZElement(tgSon)

            If Not cIZEl0 Is Nothing Then
                Dim cIZSShape0 As ICApiIronCAD.IZSceneElement

                cIZSShape0 = cIZEl0
                cIZSShape0.SetPositionTransform(icHoleMatrix)

                triHoleCDrill.Update()

                SetHoleMoveBehavior(triHoleCDrill)

                triHolePart.Update()
                triHolePart.Components(IronCADCOMInterop.EyeShapeComponentTypes.triHistory).Item(1).Shapes().Item(1).Update()
                triHolePart.Page.Update()


                SetHoleMoveBehavior(triHoleCDrill)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Casts a thin ray from the fastener, opposite its axis, and fills cCollZArray with ray
    ''' results for the parts to drill. Returns True when at least one part was found. It returns
    ''' False when no application object, no ray result or no matching part is found.
    ''' </summary>
    ' The washers and nut of the fastener's own assembly (its unique id) are not drilled: the
    ' axis runs through their bore.
    Private Function IsOwnAssemblyPart(ByVal objFastener As Object, ByVal cHitElement As ICApiIronCAD.IZElement) As Boolean
        ' True only when the fastener has a positive unique id and the hit part's instance shares
        ' it: ids 42 and 42 skip the hit, while a fastener id of 0 skips nothing. A hit with no
        ' tree shape, or any exception on the way, gives False, so that hit is kept.
        Try
            Dim objHit As Object = XformIZElementToTShape(objFastener.page, cHitElement)
            If objHit Is Nothing Then Return False
            Dim lID As Long = GetUniqueIDOfComponent(objFastener)
            Return lID > 0 AndAlso GetUniqueIDOfComponent(objHit.InstanceShape) = lID
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes over the same ray. The first pass picks one part: a hit at the start or
    ''' colinear with the ray is taken at once, otherwise the nearest hit within 5 degrees of the
    ''' ray axis. Only after that succeeds does the second pass add the other parts met along the
    ''' axis. cCollZArray has to be a live Collection; results are appended to it, never cleared.
    ''' </summary>
    Public Function RayTestForHoles(ByVal objFastener As Object, ByRef cCollZArray As Collection, ByVal cIZElement As ICApiIronCAD.IZElement, ByVal dRadius As Double) As Boolean

        Dim dX1, dY1, dZ1 As Double  'punto sulla superficie che interseca il RayTest
        Dim lngNum As Long  'dimensione cIZContacts
        Dim catRay As ICApiIronCAD.ZRayTestContext = New ICApiIronCAD.ZRayTestContext
        Dim cIZContacts As ICApiIronCAD.IZArray
        Dim cIZRayResult As ICApiIronCAD.IZRayTestResult = Nothing
        Dim cIZSceneDoc As ICApiIronCAD.IZSceneDoc
        Dim cIZScDocUtility As ICApiIronCAD.IZSceneDocUtility
        Dim cIZMU As ICApiIronCAD.IZMathUtility = Nothing
        Dim cIZRayDir As ICApiIronCAD.ZMathVector
        Dim cIZPtRayStart As ICApiIronCAD.ZMathPoint

        Dim lngID As Long
        Dim lng As Integer

        Dim bRes As Boolean = False

        Dim cICVecFastNorm As New ICAOCommon.ICVector4d

        Dim cIZSceneElementParent As ICApiIronCAD.IZSceneElement
        Dim cZMThMatrixToGShape As ICApiIronCAD.ZMathMatrix
        Dim cICMatrixToGShape As ICAOCommon.ICMatrix4d
        Dim dTX, dTY, dTZ As Double

        Dim cICLinkPosition As ICAOCommon.ICVector4d
        Dim cICLinkRotation As ICAOCommon.ICVector4d

        Dim cZMThMatrixAnchor As ICApiIronCAD.ZMathMatrix
        Dim cICMatrixtoAnchor As ICAOCommon.ICMatrix4d
        Dim dAngLinkX, dAngLinkY, dAngLinkZ, dAngLinkAngle As Double
        Dim dAngX, dAngY, dAngZ, dAngAngle As Double
        Dim dTXLink, dTYLink, dTZLink As Double

        Try
            ' ZIronCADApp is tried first and ZInovateApp only when reading it throws; with
            ' neither, the function leaves at once with False.
            cIZMU = objFastener.Application.ZIronCADApp
        Catch ex As Exception
            If cIZMU Is Nothing Then
                cIZMU = objFastener.Application.ZInovateApp
            End If
        End Try


        If cIZMU Is Nothing Then Exit Function

        lngID = cIZElement.Id

        Dim dArrFastenerDir(3) As Double

        bRes = False

        ' The fastener element is read as a scene element for two transforms: its transform to
        ' global gives the axis position and rotation, and its anchor transform gives the Z offset
        ' that sets where along the axis the ray starts.
        cIZSceneElementParent = cIZElement
        cZMThMatrixToGShape = cIZSceneElementParent.GetTransformToGlobal
        cICMatrixToGShape = GetMatrix4dFromArray(cZMThMatrixToGShape.Data, objFastener.page)
        cICMatrixToGShape.GetAxisAndAngle(dAngLinkX, dAngLinkY, dAngLinkZ, dAngLinkAngle)
        cICMatrixToGShape.GetTranslation(dTXLink, dTYLink, dTZLink)

        cICLinkPosition = New ICAOCommon.ICVector4d
        cICLinkPosition.SetPosition(dTXLink, dTYLink, dTZLink)

        ' cICLinkRotation holds the rotation axis of the fastener's global transform; with
        ' dAngLinkAngle it turns local +Z into the fastener normal.
        cICLinkRotation = New ICAOCommon.ICVector4d
        cICLinkRotation.SetPosition(dAngLinkX, dAngLinkY, dAngLinkZ)

        cZMThMatrixAnchor = cIZSceneElementParent.GetAnchorTransform
        cICMatrixtoAnchor = GetMatrix4dFromArray(cZMThMatrixAnchor.Data, objFastener.page)
        cICMatrixtoAnchor.GetTranslation(dTX, dTY, dTZ)
        cICMatrixtoAnchor.GetAxisAndAngle(dAngX, dAngY, dAngZ, dAngAngle)

        'direzione dell'asse passante per il foro
        dArrFastenerDir(0) = 0.0
        dArrFastenerDir(1) = 0.0
        dArrFastenerDir(2) = 1.0

        ' The array only seeds CreateMathVector; the components are overwritten below with the
        ' reversed fastener normal.
        cIZRayDir = cIZMU.CreateMathVector(dArrFastenerDir)


        ' The fastener normal is local +Z turned by the global axis-angle, and the ray runs
        ' opposite to it; a fastener turned a half turn about X has normal (0,0,-1), so its ray
        ' heads toward +Z.
        cICVecFastNorm.SetPosition(0.0#, 0.0#, 1.0#)
        cICVecFastNorm.RotateAboutArbitraryAxis(cICLinkRotation, dAngLinkAngle)


        cIZRayDir.X = cICVecFastNorm.X * -1
        cIZRayDir.Y = cICVecFastNorm.Y * -1
        cIZRayDir.Z = cICVecFastNorm.Z * -1


        'calcolo il punto iniziale
        cICLinkPosition.MoveAlongVector(cICVecFastNorm, dTZ)

        ' The start is the fastener's global origin moved along the normal by the anchor's Z
        ' offset; origin (0,0,0), normal (0,0,1) and offset 20 put it at (0,0,20), and the ray
        ' then runs back toward -Z.
        dTXLink = cICLinkPosition.X
        dTYLink = cICLinkPosition.Y
        dTZLink = cICLinkPosition.Z


        'sto proiettante il raggio lontano da dove dovrei trovarmi
        dArrFastenerDir(0) = cICLinkPosition.X
        dArrFastenerDir(1) = cICLinkPosition.Y
        dArrFastenerDir(2) = cICLinkPosition.Z

        cIZPtRayStart = cIZMU.CreateMathPoint(dArrFastenerDir)
        ' The start is kept twice: in page units in cICLinkPosition for the direction and distance
        ' checks, and in metres in cIZPtRayStart for the ray test itself.
        cIZPtRayStart.X = ConvertFromPageUnitToUnit(objFastener.page, cICLinkPosition.X, ICAOCommon.UnitUtils.ICUnit.icMeters)
        cIZPtRayStart.Y = ConvertFromPageUnitToUnit(objFastener.page, cICLinkPosition.Y, ICAOCommon.UnitUtils.ICUnit.icMeters)
        cIZPtRayStart.Z = ConvertFromPageUnitToUnit(objFastener.page, cICLinkPosition.Z, ICAOCommon.UnitUtils.ICUnit.icMeters)

        Dim cIZBaseApp As ICApiIronCAD.IZBaseApp = Nothing

        Try
            cIZBaseApp = objFastener.Page.Application.ZIronCADApp
        Catch ex As Exception
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = objFastener.Page.Application.ZInovateApp
            End If
        End Try

        If cIZBaseApp Is Nothing Then Exit Function

        cIZSceneDoc = cIZBaseApp.ActiveDoc
        cIZScDocUtility = cIZSceneDoc

        'carico valori da regime
        catRay.ChildElementToIgnore = cIZElement
        ' The fastener element is excluded by the context; results come unsorted, so the nearest
        ' part is found by comparing distances in the loop, among at most 100 hits.
        catRay.SortResults = False

        catRay.MaxHitNumber = 100
        catRay.RayDirection = cIZRayDir
        catRay.RayPoint = cIZPtRayStart
        catRay.RayRadius = 0.00001
        catRay.RayTestRequestTypes = 22


        ' dDistFast starts far above any model distance and lPointer at -1, meaning no candidate
        ' yet.
        Dim dDistFast As Double = 1.0E+18
        Dim lPointer As Integer = -1


        cIZContacts = cIZScDocUtility.RayTest(catRay)

        If Not cIZContacts Is Nothing Then

            'aggiungo le parti in collisione se ci sono
            Try
                ' IZArray hands back its count and items through ByRef arguments, and its indices
                ' run from 0.
                cIZContacts.Count(lngNum)

                For lng = 0 To lngNum - 1

                    cIZContacts.Get(lng, cIZRayResult)

                    Debug.Print(cIZRayResult.HitElement.Name)

                    ' Hits on the fastener element itself and on parts of its own assembly are
                    ' skipped, here and again in the second pass.
                    If cIZRayResult.HitElement.Id = lngID Then Continue For
                    If IsOwnAssemblyPart(objFastener, cIZRayResult.HitElement) Then Continue For

                    GetRayGlobalPosition(objFastener.application.activepage(), cIZRayResult, dX1, dY1, dZ1)

                    '----------------------------------
                    Dim cVecHit As New ICAOCommon.ICVector4d
                    Dim cVecDir As New ICAOCommon.ICVector4d

                    ' cVecHit runs from the start to the hit in page units; its length, read
                    ' before normalizing, is the hit distance used in the test below.
                    cVecHit.SetPositionFromPoints(cICLinkPosition.X, dX1, cICLinkPosition.Y, dY1, cICLinkPosition.Z, dZ1)
                    Dim dHitDist As Double = cVecHit.Length
                    cVecHit.Normalize()

                    cVecDir.SetPosition(cIZRayDir.X, cIZRayDir.Y, cIZRayDir.Z)

                    ' A hit that lies on the start point (within round-off of it, far below any
                    ' model length), or one colinear with the ray, is taken at once and ends the
                    ' first pass without the nearest-distance search.
                    If dHitDist < 0.000001 Or cVecHit.GetColinearStatus(cVecDir) = ICAOCommon.ICVector4d.ICColinearStatus.cvcIsColinear Then
                        cCollZArray.Add(cIZRayResult)
                        bRes = True
                        Exit For
                    End If


                    ' The angle is folded to at most 90, so a hit on the far side of the start
                    ' counts like one ahead: 170 becomes 10 and is dropped by the 5 limit, while
                    ' 178 becomes 2 and stays a candidate.
                    Dim dAngTra As Double
                    dAngTra = cVecHit.AngleBetween(cVecDir)

                    If dAngTra > 90 Then
                        dAngTra = 180 - dAngTra
                    End If

                    If dAngTra > 5 Then
                        Continue For
                    End If

                    If cVecHit.GetColinearStatus(cVecDir) = ICAOCommon.ICVector4d.ICColinearStatus.cvcIsParallel Then
                        Continue For
                    End If

                    cIZContacts.Get(lng, cIZRayResult)

                    Debug.Print(cIZRayResult.HitElement.Name & "  " & cIZRayResult.NormalDirection.X & "    " & cIZRayResult.NormalDirection.Y & "    " & cIZRayResult.NormalDirection.Z)

                    Dim dDistance As Double

                    ' The metre start point is scaled by 1000 before being compared with the
                    ' page-unit hit point; the smallest distance wins, and on a tie the earlier
                    ' index stays because the comparison is strict.
                    dDistance = Math.Sqrt((cIZPtRayStart.X * 1000 - dX1) ^ 2 + (cIZPtRayStart.Y * 1000 - dY1) ^ 2 + (cIZPtRayStart.Z * 1000 - dZ1) ^ 2)

                    If dDistance < dDistFast Then
                        lPointer = lng
                        dDistFast = dDistance
                    End If


                Next lng

                ' The chosen index is read from the array again, since cIZRayResult has been
                ' overwritten by the later iterations.
                If lPointer >= 0 Then
                    cIZContacts.Get(lPointer, cIZRayResult)
                    cCollZArray.Add(cIZRayResult)
                    bRes = True
                End If


            Catch ex As Exception
                ' An exception while reading contacts ends the function with bRes as it stands,
                ' skipping the second pass.
                Return bRes
            End Try


            ' The second pass runs only when the first pass found a part.
            If bRes = False Then
                GoTo f_end
            End If


            ' The same context is reused, so the second ray test repeats the first with identical
            ' start, direction, hit limit and ignored element.
            catRay.RayRadius = 0.00001
            cIZContacts = cIZScDocUtility.RayTest(catRay)

            Dim lngTLS As Long
            Dim bFind As Boolean
            Dim lng2 As Integer
            Dim lDiv As Long

            If Not cIZContacts Is Nothing Then

                cIZContacts.Count(lngNum)

                For lng = 0 To lngNum - 1

                    cIZContacts.Get(lng, cIZRayResult)
                    lngTLS = cIZRayResult.HitElement.Id

                    If lngTLS = lngID Then Continue For
                    If IsOwnAssemblyPart(objFastener, cIZRayResult.HitElement) Then Continue For

                    bFind = False

                    ' cCollZArray is indexed from 1; bFind marks elements already collected, the
                    ' first-pass pick included, so an element starts at most one group of results
                    ' in this loop.
                    For lng2 = 1 To cCollZArray.Count

                        Dim cIZRayCheck As ICApiIronCAD.IZRayTestResult = cCollZArray(lng2)

                        If cIZRayCheck.HitElement.Id = lngTLS Then

                            bFind = True
                            Exit For

                        End If

                    Next lng2

                    Debug.Print(cIZRayResult.HitElement.Name)

                    GetRayGlobalPosition(objFastener.application.activepage, cIZRayResult, dX1, dY1, dZ1)


                    Dim cVecHit As New ICAOCommon.ICVector4d
                    Dim cVecDir As New ICAOCommon.ICVector4d

                    cVecHit.SetPositionFromPoints(cICLinkPosition.X, dX1, cICLinkPosition.Y, dY1, cICLinkPosition.Z, dZ1)
                    cVecHit.Normalize()

                    cVecDir.SetPosition(cIZRayDir.X, cIZRayDir.Y, cIZRayDir.Z)

                    If cVecHit.GetColinearStatus(cICVecFastNorm) <> ICAOCommon.ICVector4d.ICColinearStatus.cvcIsParallel Then
                        Continue For
                    End If

                    ' A new element is appended, then the rest of the array is scanned for further
                    ' hits on that same element whose direction from the start is colinear with
                    ' the normal; those are appended after it, so one element can appear more than
                    ' once.
                    If bFind = False Then
                        Debug.Print(cIZRayResult.HitElement.Name & vbTab & cIZRayResult.HitPoint.X * 1000 & vbTab & cIZRayResult.HitPoint.Y * 1000 & vbTab & cIZRayResult.HitPoint.Z * 1000 & vbTab & vbTab & cIZRayResult.NormalDirection.X & vbTab & cIZRayResult.NormalDirection.Y & vbTab & cIZRayResult.NormalDirection.Z)
                        cCollZArray.Add(cIZRayResult)

                        For lDiv = lng + 1 To lngNum - 1

                            cIZContacts.Get(lDiv, cIZRayResult)

                            Debug.Print(cIZRayResult.HitElement.Name & vbTab & cIZRayResult.HitPoint.X * 1000 & vbTab & cIZRayResult.HitPoint.Y * 1000 & vbTab & cIZRayResult.HitPoint.Z * 1000 & vbTab & vbTab & cIZRayResult.NormalDirection.X & vbTab & cIZRayResult.NormalDirection.Y & vbTab & cIZRayResult.NormalDirection.Z)

                            GetRayGlobalPosition(objFastener.application.activepage, cIZRayResult, dX1, dY1, dZ1)

                            Dim cVecHit1 As New ICAOCommon.ICVector4d

                            cVecHit1.SetPositionFromPoints(cICLinkPosition.X, dX1, cICLinkPosition.Y, dY1, cICLinkPosition.Z, dZ1)
                            cVecHit1.Normalize()

                            If cVecHit1.GetColinearStatus(cICVecFastNorm) = ICAOCommon.ICVector4d.ICColinearStatus.cvcIsColinear Then
                                If cIZRayResult.HitElement.Id = lngTLS Then
                                    cCollZArray.Add(cIZRayResult)
                                End If
                            End If

                        Next lDiv


                    End If

                Next lng

            End If


        End If

' Shared exit for both passes; False here means the first pass found no part.
f_end:

        RayTestForHoles = bRes

        Exit Function


    End Function

    ''' <summary>
    ''' Collects, along a ray that runs down the outside of the bolt, the surfaces of parts that are
    ''' neither washers nor IronPRO fasteners. Returns True once the ray test returns an array, even
    ''' if nothing was collected, and False when the application is missing, the ray test gives
    ''' Nothing or an exception occurs. cCollZArray is passed ByVal but is a reference, so the
    ''' caller's Collection receives the results.
    ''' </summary>
    Public Function RayTestForBoltLength(ByVal objFastener As Object, ByVal cCollZArray As Collection, ByVal cIZElement As ICApiIronCAD.IZElement, ByVal dDiameter As Double) As Boolean

        Dim dX1, dY1, dZ1 As Double  'punto sulla superficie che interseca il RayTest
        Dim lngNum As Long  'dimensione cIZContacts
        Dim catRay As ICApiIronCAD.ZRayTestContext = New ICApiIronCAD.ZRayTestContext
        Dim cIZContacts As ICApiIronCAD.IZArray
        Dim cIZRayResult As ICApiIronCAD.IZRayTestResult = Nothing
        Dim cIZSceneDoc As ICApiIronCAD.IZSceneDoc
        Dim cIZScDocUtility As ICApiIronCAD.IZSceneDocUtility
        Dim cIZMU As ICApiIronCAD.IZMathUtility = Nothing
        Dim cIZRayDir As ICApiIronCAD.ZMathVector
        Dim cIZPtRayStart As ICApiIronCAD.ZMathPoint


        Dim lngID As Long
        Dim lng As Integer

        Dim bRes As Boolean = False

        Dim cICVecFastNorm As New ICAOCommon.ICVector4d

        Dim cIZSceneElementParent As ICApiIronCAD.IZSceneElement
        Dim cZMThMatrixToGShape As ICApiIronCAD.ZMathMatrix
        Dim cICMatrixToGShape As ICAOCommon.ICMatrix4d

        Dim cICLinkPosition As ICAOCommon.ICVector4d
        Dim cICLinkRotation As ICAOCommon.ICVector4d

        Dim dAngLinkAngle As Double
        Dim dTXLink, dTYLink, dTZLink As Double

        Dim dX, dY, dZ As Double

        lngID = cIZElement.Id

        Dim dArrFastenerDir(3) As Double

        bRes = False

        cICLinkRotation = New ICAOCommon.ICVector4d

        cIZSceneElementParent = cIZElement
        cZMThMatrixToGShape = cIZSceneElementParent.GetTransformToGlobal
        cICMatrixToGShape = GetMatrix4dFromArray(cZMThMatrixToGShape.Data, objFastener.page)
        ' Here the normal comes from the fastener shape's own GetNormal instead of a fixed +Z, and
        ' is turned by the axis vector and angle of the global transform.
        cICMatrixToGShape.GetVectorAxisAndAngle(cICLinkRotation, dAngLinkAngle)
        cICMatrixToGShape.GetTranslation(dTXLink, dTYLink, dTZLink)


        objFastener.GetNormal(dX, dY, dZ)
        cICVecFastNorm.SetPosition(dX, dY, dZ)
        cICVecFastNorm.RotateAboutArbitraryAxis(cICLinkRotation, dAngLinkAngle)

        Try
            cIZMU = objFastener.Application.ZIronCADApp
        Catch ex As Exception
            If cIZMU Is Nothing Then
                cIZMU = objFastener.Application.ZInovateApp
            End If
        End Try

        If cIZMU Is Nothing Then Exit Function

        'direzione dell'asse passante per il foro
        dArrFastenerDir(0) = 0.0
        dArrFastenerDir(1) = 0.0
        dArrFastenerDir(2) = 0.0

        ' CreateMathVector is seeded with a zero vector; the direction is then set to the rotated
        ' normal, reversed.
        cIZRayDir = cIZMU.CreateMathVector(dArrFastenerDir)

        cIZRayDir.X = cICVecFastNorm.X * -1
        cIZRayDir.Y = cICVecFastNorm.Y * -1
        cIZRayDir.Z = cICVecFastNorm.Z * -1

        Dim cIZBaseApp As ICApiIronCAD.IZBaseApp = Nothing

        Try
            cIZBaseApp = objFastener.Page.Application.ZIronCADApp
        Catch ex As Exception
            If cIZBaseApp Is Nothing Then
                cIZBaseApp = objFastener.Page.Application.ZInovateApp
            End If
        End Try

        If cIZBaseApp Is Nothing Then Exit Function


        cIZSceneDoc = cIZBaseApp.ActiveDoc
        cIZScDocUtility = cIZSceneDoc


        'shift laterale del foro , sposto nella direzione perpendicolare all' anchor del fastener
        Dim cICVecFastLat As New ICAOCommon.ICVector4d
        ' The sideways direction is the normal rotated 90 degrees about Y, or a perpendicular in
        ' the XY plane when that rotation leaves it along the axis. Moving the start by
        ' half the diameter puts the ray on the bolt's outer surface. For example, a diameter of
        ' 10 moves it 5 page units sideways.
        cICVecFastLat.SetPosition(cICVecFastNorm.X, cICVecFastNorm.Y, cICVecFastNorm.Z)
        cICVecFastLat.Rotate(ICAOCommon.ICRotateAbout.icRotAboutY, 90.0)
        If cICVecFastLat.GetColinearStatus(cICVecFastNorm) <> ICAOCommon.ICVector4d.ICColinearStatus.cvcNotColinear Then
            cICVecFastLat.SetPosition(cICVecFastNorm.Y, -cICVecFastNorm.X, 0.0#)
        End If


        ' dTXLink, dTYLink and dTZLink end up holding this shifted start in page units, and every
        ' distance below is measured from it.
        cICLinkPosition = New ICAOCommon.ICVector4d
        cICLinkPosition.SetPosition(dTXLink, dTYLink, dTZLink)
        cICLinkPosition.MoveAlongVector(cICVecFastLat, dDiameter / 2.0)

        dTXLink = cICLinkPosition.X
        dTYLink = cICLinkPosition.Y
        dTZLink = cICLinkPosition.Z

        'sto proiettante il raggio lontano da dove dovrei trovarmi
        dArrFastenerDir(0) = dTXLink
        dArrFastenerDir(1) = dTYLink
        dArrFastenerDir(2) = dTZLink

        cIZPtRayStart = cIZMU.CreateMathPoint(dArrFastenerDir)
        cIZPtRayStart.X = ConvertFromPageUnitToUnit(objFastener.page, dTXLink, ICAOCommon.UnitUtils.ICUnit.icMeters)
        cIZPtRayStart.Y = ConvertFromPageUnitToUnit(objFastener.page, dTYLink, ICAOCommon.UnitUtils.ICUnit.icMeters)
        cIZPtRayStart.Z = ConvertFromPageUnitToUnit(objFastener.page, dTZLink, ICAOCommon.UnitUtils.ICUnit.icMeters)

        'carico valori da regime
        catRay.SortResults = False

        catRay.MaxHitNumber = 100
        catRay.RayDirection = cIZRayDir
        catRay.RayPoint = cIZPtRayStart
        ' No element is set to ignore here; the fastener's own parts are dropped by the washer and
        ' IronPRO checks below, and the radius is ten times the one in RayTestForHoles.
        catRay.RayRadius = 0.0001
        catRay.RayTestRequestTypes = 22

        Try

            cIZContacts = cIZScDocUtility.RayTest(catRay)

            If Not cIZContacts Is Nothing Then

                'aggiungo le parti in collisione se ci sono

                cIZContacts.Count(lngNum)

                Debug.Print("*******")

                Dim dLastDist As Double = 0

                ' IZArray indices are 0-based, so every contact returned by the ray test is
                ' examined.
                For lng = 0 To lngNum - 1

                    cIZContacts.Get(lng, cIZRayResult)

                    ' If the hit element maps to no tree shape, the member access on Nothing
                    ' throws and the whole call returns False.
                    Dim tsR = Utils.XformIZElementToTShape(objFastener.application.activePage, cIZRayResult.HitElement)


                    If Not Utils.IsPartAWasher(tsR.instanceShape) And Not Utils.isAnIronPROFastener(tsR.instanceShape) Then
                        GetRayResultGlobalPosition(objFastener.application.activepage(), cIZRayResult, dX1, dY1, dZ1)
                        ' The hit normal is turned into the global frame so it can be compared
                        ' with the global fastener normal.
                        Dim cTmp As ICAOCommon.ICVector4d = GetRayResultGlobalDirection(objFastener.application.activepage(), cIZRayResult)


                        ' distance is in page units from the shifted start; a hit exactly at the
                        ' start, distance 0, is ignored.
                        Dim distance As Double = Math.Sqrt((dTXLink - dX1) ^ 2 + (dTYLink - dY1) ^ 2 + (dTZLink - dZ1) ^ 2)
                        If distance > 0 Then
                            ' Only the last kept distance is remembered: with hits at 5, 5, 8 and
                            ' 5 that pass the direction tests, the second 5 is dropped but the
                            ' last 5 is kept again.
                            If Not distance = dLastDist And cICVecFastNorm.GetColinearStatus(cTmp) = 2 Then
                                Dim cTmp1 As New ICAOCommon.ICVector4d
                                cTmp1.SetPositionFromPoints(dTXLink, dX1, dTYLink, dY1, dTZLink, dZ1)
                                cTmp1.Normalize()

                                If cTmp1.GetColinearStatus(cICVecFastNorm) <> 1 Then
                                    dLastDist = distance
                                    cCollZArray.Add(cIZRayResult)
                                End If
                            End If
                        End If

                        Debug.Print(cIZRayResult.HitElement.Name & vbTab & dX1 * 1000.0 & vbTab & dY1 * 1000.0 & vbTab & dZ1 * 1000.0 & vbTab & vbTab & cTmp.X & vbTab & cTmp.Y & vbTab & cTmp.Z)
                    End If

                Next lng
                Debug.Print("*******")

                ' Set as soon as the array exists, even when no hit survived the filters.
                bRes = True
            End If

        Catch ex As Exception
            bRes = False
            Return False
        End Try

        RayTestForBoltLength = bRes

        Exit Function


    End Function

    ''' <summary>
    ''' Puts the page-unit hit point into a pure translation matrix, multiplies it by the hit
    ''' element's transform to global and reads the translation back, so dx, dy, dz are the hit in
    ''' global page units. On a millimetre page, a hit at 0.01 m along x inside an unrotated element
    ''' placed at x=100 gives x=110.
    ''' </summary>
    Public Sub GetRayGlobalPosition(ByVal objICPage As Object, ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        'Function che restituisce la posizione nello spazio globale del punto di intersezione tra il RayTest e
        'la superficie piu' vicina.
        Dim cuniUtils As ICAOCommon.UnitUtils

        cuniUtils = New ICAOCommon.UnitUtils

        Dim dPX, dPY, dPZ As Double


        ' The ray test's points are in metres (system units), taken to page units as the matrix's
        ' translation is (GetMatrix4dFromArray); so are those of the ray tests above.
        dPX = cuniUtils.ConvertUnits(objICPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        dPY = cuniUtils.ConvertUnits(objICPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        dPZ = cuniUtils.ConvertUnits(objICPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

        Dim cICMatrix As New ICAOCommon.ICMatrix4d
        cICMatrix.SetTranslation(dPX, dPY, dPZ, False)

        Dim cIZSceneElement As ICApiIronCAD.IZSceneElement
        Dim cZMathMatrix As ICApiIronCAD.ZMathMatrix
        Dim cICMatrixHit As ICAOCommon.ICMatrix4d

        cIZSceneElement = cZrayResult.HitElement

        cZMathMatrix = cIZSceneElement.GetTransformToGlobal

        cICMatrixHit = GetMatrix4dFromArray(cZMathMatrix.Data, objICPage)

        cICMatrix.MultiplySelfByMatrix(cICMatrixHit)
        cICMatrix.GetTranslation(dx, dy, dz)

    End Sub


    ''' <summary>
    ''' Same steps and result as GetRayGlobalPosition; RayTestForBoltLength calls this one and
    ''' RayTestForHoles the other.
    ''' </summary>
    Public Sub GetRayResultGlobalPosition(objPage As Object, cZrayResult As ICApiIronCAD.IZRayTestResult, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
        'Function che restituisce la posizione nello spazio globale del punto di intersezione tra il RayTest e
        'la superficie piu' vicina.
        Dim cuniUtils As ICAOCommon.UnitUtils

        cuniUtils = New ICAOCommon.UnitUtils

        Dim dPX, dPY, dPZ As Double

        dPX = cuniUtils.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        dPY = cuniUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        dPZ = cuniUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)

        Dim cICMatrix As New ICAOCommon.ICMatrix4d
        cICMatrix.SetTranslation(dPX, dPY, dPZ, False)

        Dim cIZSceneElement As ICApiIronCAD.IZSceneElement
        Dim cZMathMatrix As ICApiIronCAD.ZMathMatrix
        Dim cICMatrixHit As ICAOCommon.ICMatrix4d

        cIZSceneElement = cZrayResult.HitElement

        cZMathMatrix = cIZSceneElement.GetTransformToGlobal

        cICMatrixHit = GetMatrix4dFromArray(cZMathMatrix.Data, objPage)

        cICMatrix.MultiplySelfByMatrix(cICMatrixHit)
        cICMatrix.GetTranslation(dx, dy, dz)

    End Sub


    ''' <summary>
    ''' Returns the hit surface normal turned into the global frame by the axis-angle of the
    ''' combined matrix. The hit-point translation set first does not change that axis or angle, so
    ''' only the element's rotation reaches the normal, and its length stays as the ray test gave
    ''' it.
    ''' </summary>
    Public Function GetRayResultGlobalDirection(objPage As Object, cZrayResult As ICApiIronCAD.IZRayTestResult) As ICAOCommon.ICVector4d
        Dim cuniUtils As ICAOCommon.UnitUtils

        cuniUtils = New ICAOCommon.UnitUtils

        Dim dPX, dPY, dPZ As Double

        dPX = cuniUtils.ConvertUnits(objPage, cZrayResult.HitPoint.X, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        dPY = cuniUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Y, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        dPZ = cuniUtils.ConvertUnits(objPage, cZrayResult.HitPoint.Z, ICAOCommon.UnitUtils.ICUnit.icMeters, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)


        Dim cICVector As New ICAOCommon.ICVector4d
        Dim cICVectorRot As New ICAOCommon.ICVector4d
        cICVector.SetPosition(cZrayResult.NormalDirection.X, cZrayResult.NormalDirection.Y, cZrayResult.NormalDirection.Z)

        Dim cICMatrix As New ICAOCommon.ICMatrix4d
        cICMatrix.SetTranslation(dPX, dPY, dPZ, False)

        Dim cIZSceneElement As ICApiIronCAD.IZSceneElement
        Dim cZMathMatrix As ICApiIronCAD.ZMathMatrix
        Dim cICMatrixHit As ICAOCommon.ICMatrix4d

        cIZSceneElement = cZrayResult.HitElement

        cZMathMatrix = cIZSceneElement.GetTransformToGlobal

        cICMatrixHit = GetMatrix4dFromArray(cZMathMatrix.Data, objPage)

        cICMatrix.MultiplySelfByMatrix(cICMatrixHit)
        Dim dAngle As Double
        cICMatrix.GetVectorAxisAndAngle(cICVectorRot, dAngle)

        cICVector.RotateAboutArbitraryAxis(cICVectorRot, dAngle)


        Return cICVector


    End Function

    ''' <summary>
    ''' Depth-first over the tree: group and compound shapes are entered, and other shapes with a
    ''' positive Type are tested. A shape matches when its first variable component has IronPRO in
    ''' name slot 0, a name starting with Hole in slot 1 and lID in number slot 2; matches are
    ''' appended in tree order, and a Nothing child list ends that branch quietly.
    ''' </summary>
    Public Sub getCollectionOfHolesUsingID(ByVal pChildShapes As Object, ByVal lID As Long, ByVal objHoleCollection As Collection)

        If pChildShapes Is Nothing Then Exit Sub

        Dim l1 As Integer

        For l1 = 1 To pChildShapes.Count

            Dim ctSubShape As Object

            ctSubShape = pChildShapes.Item(l1)

            If ctSubShape.InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.triGroupShape Then
                getCollectionOfHolesUsingID(ctSubShape.ChildShapes, lID, objHoleCollection)

            ElseIf ctSubShape.InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.triCompoundShape Then
                getCollectionOfHolesUsingID(ctSubShape.ChildShapes, lID, objHoleCollection)

            ElseIf ctSubShape.InstanceShape.Type > 0 Then


                If ctSubShape.InstanceShape.Type > 0 Then
                    If ctSubShape.InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count > 0 Then


                        Dim triVar0 As Object
                        triVar0 = ctSubShape.InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
                        If (triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 0).Value = "IronPRO") And (Left(triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value, 4) = "Hole") Then
                            If triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value = lID Then
                                objHoleCollection.Add(ctSubShape.InstanceShape)
                            End If
                        End If
                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Same walk and tag test as getCollectionOfHolesUsingID, except that any nonzero number in
    ''' slot 2 matches, so holes of every screw Id are gathered and a hole tagged 0 is left out.
    ''' </summary>
    Public Sub getCollectionOfAutomaticHoles(ByVal pChildShapes As Object, ByVal objHoleCollection As Collection)

        If pChildShapes Is Nothing Then Exit Sub

        Dim l1 As Integer

        For l1 = 1 To pChildShapes.Count

            Dim ctSubShape As Object

            ctSubShape = pChildShapes.Item(l1)


            If ctSubShape.InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.triGroupShape Then
                getCollectionOfAutomaticHoles(ctSubShape.ChildShapes, objHoleCollection)


            ElseIf ctSubShape.InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.triCompoundShape Then
                getCollectionOfAutomaticHoles(ctSubShape.ChildShapes, objHoleCollection)


            ElseIf ctSubShape.InstanceShape.Type > 0 Then

                If ctSubShape.InstanceShape.Type > 0 Then
                    If ctSubShape.InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count > 0 Then

                        Dim triVar0 As Object
                        triVar0 = ctSubShape.InstanceShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)
                        If (triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 0).Value = "IronPRO") And (Left(triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 1).Value, 4) = "Hole") Then
                            If triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value <> 0 Then
                                objHoleCollection.Add(ctSubShape.InstanceShape)
                            End If
                        End If
                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Starts from the shape's position transform and multiplies in the SizeboxToParentTransform of
    ''' each ancestor, climbing the tree shape's parents until one with SystemID 0 has been applied.
    ''' A shape that already has SystemID 0 gets its own SizeboxToParentTransform once, and any
    ''' exception stops the climb with what has been accumulated.
    ''' </summary>
    Public Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)

        Dim cICSh As New ICAOCommon.ICShape
        Dim cICMatrix As ICAOCommon.ICMatrix4d
        Dim cICMatrixStep As ICAOCommon.ICMatrix4d

        Dim cScUt As New ICAOCommon.SceneUtils

        Dim ctShape As Object

        ' If the shape has no tree shape on the active page, the first access in the loop throws,
        ' the loop ends, and only the position transform's translation is returned.
        ctShape = XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)

        cICSh.Shape = shape
        cICMatrix = cICSh.PositionTransform

        Dim ctParent As Object

        ctParent = ctShape
        Do
            Try
                If ctParent.instanceshape.SystemID <> 0 Then

                    ctParent = ctParent.parent

                    Try
                        cICSh.Shape = ctParent.instanceshape
                    Catch ex As Exception

                        Exit Do
                    End Try


                End If

                cICMatrixStep = cICSh.SizeboxToParentTransform
                cICMatrix.MultiplySelfByMatrix(cICMatrixStep)

            Catch ex As Exception

                Exit Do

            End Try

        Loop Until ctParent.instanceshape.SystemID = 0

        cICMatrix.GetTranslation(dx, dy, dz)

    End Sub

    ''' <summary>
    ''' The same climb as GetShapeGlobalPosition; the shape's local normal is then turned by the
    ''' accumulated matrix's axis-angle, so only rotation reaches the result.
    ''' </summary>
    Public Function GetGlobalNormal(ByVal shape As Object) As ICAOCommon.ICVector4d

        Dim cICSh As New ICAOCommon.ICShape
        Dim cICMatrix As ICAOCommon.ICMatrix4d
        Dim cICMatrixStep As ICAOCommon.ICMatrix4d

        Dim cScUt As New ICAOCommon.SceneUtils

        Dim dvx, dvy, dvz As Double

        shape.getNormal(dvx, dvy, dvz)

        Dim cIC4Normal As New ICAOCommon.ICVector4d

        cIC4Normal.SetPosition(dvx, dvy, dvz)

        Dim ctShape As Object

        ctShape = XFormShapeToTreeShape(shape.application.activePage.shape.ChildShapes, shape)

        cICSh.Shape = shape
        cICMatrix = cICSh.PositionTransform

        Dim ctParent As Object

        ctParent = ctShape
        Do
            Try
                If ctParent.instanceshape.SystemID <> 0 Then

                    ctParent = ctParent.parent

                    Try
                        cICSh.Shape = ctParent.instanceshape
                    Catch ex As Exception

                        Exit Do
                    End Try


                End If

                cICMatrixStep = cICSh.SizeboxToParentTransform
                cICMatrix.MultiplySelfByMatrix(cICMatrixStep)

            Catch ex As Exception

                Exit Do

            End Try

        Loop Until ctParent.instanceshape.SystemID = 0

        Dim cICVector As New ICAOCommon.ICVector4d
        Dim dAngle As Double

        cICMatrix.GetVectorAxisAndAngle(cICVector, dAngle)

        cIC4Normal.RotateAboutArbitraryAxis(cICVector, dAngle)

        Return cIC4Normal

    End Function

    ''' <summary>
    ''' Like the climbs above, but it starts from the anchor transform and moves up through
    ''' SceneUtils.GetShapeParent on instance shapes, with no exception handling, so a failing
    ''' parent lookup propagates to the caller; the output is axis components and angle.
    ''' </summary>
    Private Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double)

        Dim cICSh As New ICAOCommon.ICShape
        Dim cICMatrix As ICAOCommon.ICMatrix4d
        Dim cICMatrixStep As ICAOCommon.ICMatrix4d

        Dim cScUt As New ICAOCommon.SceneUtils

        cICSh.Shape = shape
        cICMatrix = cICSh.AnchorTransform

        Dim ctParent As Object

        ctParent = shape
        Do

            If ctParent.SystemID <> 0 Then
                ctParent = cScUt.GetShapeParent(ctParent)
                cICSh.Shape = ctParent
            End If

            cICMatrixStep = cICSh.SizeboxToParentTransform
            cICMatrix.MultiplySelfByMatrix(cICMatrixStep)

        Loop Until ctParent.SystemID = 0

        cICMatrix.GetAxisAndAngle(drx, dry, drz, drangle)

    End Sub

    ''' <summary>
    ''' Searches the active page's tree for a tree shape whose TSID equals lID and returns it, or
    ''' Nothing.
    ''' </summary>
    Private Function GetTreeShapeUsingID(ByVal objPage As Object, ByVal lID As Long)

        GetTreeShapeUsingID = findTShapeInScene(objPage.shape.ChildShapes, lID)

    End Function

    ''' <summary>
    ''' Depth-first by TSID: a child matching lID is returned at once, and only group shapes are
    ''' searched deeper, so a match inside a compound shape is not reached. The first match in item
    ''' order wins.
    ''' </summary>
    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object

        findTShapeInScene = Nothing


        If pChildShapes Is Nothing Then Exit Function


        Dim l1 As Long

        For l1 = 1 To pChildShapes.Count

            Dim ctSubShape As Object

            ctSubShape = pChildShapes.Item(l1)

            Debug.Print(ctSubShape.TSID)

            ctSubShape = pChildShapes.Item(l1)

            If ctSubShape.TSID = lID Then
                findTShapeInScene = ctSubShape
                Exit For
            End If

            If Not findTShapeInScene Is Nothing Then Exit For

            ctSubShape = pChildShapes.Item(l1)

            If ctSubShape.InstanceShape.Type = IronCADCOMInterop.EyeShapeTypes.triGroupShape Then
                findTShapeInScene = findTShapeInScene(ctSubShape.ChildShapes, lID)
            End If

            If Not findTShapeInScene Is Nothing Then Exit For

        Next

    End Function

    ''' <summary>
    ''' Reuses the shape's first UI behavior component, or adds one when it has none, so repeated
    ''' calls never stack behaviors, then sets its move control. The two opposite one-unit shifts
    ''' along X cancel out: a shape at x=5 goes to 6 and back to 5.
    ''' </summary>
    Private Sub SetHoleMoveBehavior(ByVal objShape As Object)

        'aggiunge un behavior alla shape con funzione di move control settata a 4 (vincolati tutti tranne lo spostamento superficie)

        Dim behHole As Object


        If objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Count = 0 Then

            behHole = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Add

        Else
            behHole = objShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triUIBehavior).Item(1)

        End If


        behHole.Variable(IronCADCOMInterop.EyeBehaviorComponentVariables.triMoveControl).Value = 4

        objShape.Shift(1, 0, 0, True)
        objShape.Shift(-1, 0, 0, True)
    End Sub
    ''' <summary>
    ''' True only when Links exists and holds at least one entry; a Nothing collection and an empty
    ''' one both give False.
    ''' </summary>
    Private Function isShapeLinked(ByVal objShape As Object) As Boolean

        Dim curColl As Object

        curColl = objShape.Links

        If Not curColl Is Nothing Then

            If curColl.Count > 0 Then

                Return True

            Else
                Return False

            End If

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Looks at the part's direct children only. A child qualifies when it is a turn shape whose
    ''' first sweep component subtracts material and whose IronPRO tag number equals lID; a child
    ''' whose checks throw is passed over. The first match is returned, otherwise Nothing.
    ''' </summary>
    Private Function getHoleInPartUsingUniqueID(ByVal objTPart As Object, ByVal lID As Long) As Object

        Dim l1 As Integer
        Dim objHoleShape As Object

        For l1 = 1 To objTPart.ChildShapes.Count

            objHoleShape = objTPart.ChildShapes.Item(l1).InstanceShape

            If objHoleShape.Type = IronCADCOMInterop.EyeShapeTypes.triTurnShape Then

                Try
                    Dim objSweep As Object

                    objSweep = objHoleShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triSweep).Item(1)

                    If objSweep.Variable(IronCADCOMInterop.EyeSolidComponentVariables.triOperationType).value = IronCADCOMInterop.EyeShapeOperationTypes.triSubtract Then

                        Dim l As Long

                        l = getHoleUniqueID(objHoleShape)

                        If l = lID Then
                            getHoleInPartUsingUniqueID = objHoleShape
                            Exit For
                        End If
                    End If

                Catch ex As Exception

                End Try

            End If

        Next

        Return getHoleInPartUsingUniqueID

    End Function

    ''' <summary>
    ''' Reads number slot 2 of the first variable component when name slot 0 is IronPRO; without a
    ''' variable component or with another name the Long default 0 comes back, the same value
    ''' getCollectionOfAutomaticHoles treats as untagged.
    ''' </summary>
    Private Function getHoleUniqueID(ByVal objHole As Object) As Long

        If objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Count > 0 Then

            Dim triVar0 As Object
            triVar0 = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.triVariable).Item(1)

            If triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triName, 0).Value = "IronPRO" Then
                Dim j As Integer

                j = triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 1).Value
                getHoleUniqueID = triVar0.Variable(IronCADCOMInterop.EyeVariableComponentVariables.triNumber, 2).Value
            End If

        End If

    End Function
    ''' <summary>
    ''' Checks the tree shape's own instance first, then climbs parents and returns the first
    ''' nonzero mirror value. The climb stops at a parent with TSID 0 or at the first error, and the
    ''' result is then 0; an unmirrored part under a mirrored group gets the group's value.
    ''' </summary>
    Private Function isTShapeMirrored(ByVal objTreeShape As Object) As Long
        'controllo che non sia una part speculare

        Dim r As Long

        r = isShapeMirrored(objTreeShape.InstanceShape)

        If r Then
            isTShapeMirrored = r
        Else

            Dim tsParent As Object

            tsParent = objTreeShape
            ' On Error Resume Next turns a failed Parent or tsid read into a set Err.Number with
            ' lID left at 0, which ends the loop instead of throwing.
            On Error Resume Next

            Dim lID As Long

            Do

                lID = 0
                tsParent = tsParent.Parent
                lID = tsParent.tsid

                If lID Then

                    If Err.Number = 0 Then
                        r = isShapeMirrored(tsParent.InstanceShape)

                        If r Then
                            isTShapeMirrored = r
                            Exit Function
                        End If
                    End If

                Else
                    Exit Do
                End If

            Loop Until lID = 0 Or Err.Number <> 0

            On Error GoTo 0

        End If


    End Function


    ''' <summary>
    ''' Reads the mirror variable of the shape's first position component as a Long; callers treat
    ''' any nonzero value as mirrored and pass it on to mirror.
    ''' </summary>
    Private Function isShapeMirrored(ByVal ctShape As Object) As Long

        Dim PosComp As Object
        Dim l As Long = 0

        PosComp = ctShape.Components(IronCADCOMInterop.EyeShapeComponentTypes.triPosition).Item(1)
        l = PosComp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.triMirror).Value

        isShapeMirrored = l

    End Function

    ''' <summary>
    ''' Normalizes the hit surface normal, carries it through the hit element's transform to global
    ''' and compares it with the fastener normal at a tolerance of 0.001 set on both vectors. Only
    ''' the NotColinear status gives False; any other status gives True. The caller's
    ''' cICVecFastenerNormal keeps the Epsilon of 0.001 after the call.
    ''' </summary>
    Public Function VerifyHoleDirection(ByVal cZrayResult As ICApiIronCAD.IZRayTestResult, ByVal cICVecFastenerNormal As ICAOCommon.ICVector4d, ByVal objPage As Object) As Boolean

        Dim dX, dY, dZ As Double

        Dim cICVecHoleDir As New ICAOCommon.ICVector4d

        dX = cZrayResult.NormalDirection.X
        dY = cZrayResult.NormalDirection.Y
        dZ = cZrayResult.NormalDirection.Z

        cICVecHoleDir.SetPosition(dX, dY, dZ)
        cICVecHoleDir.Normalize()

        'rotazione intorno all'asse Z dell'elemento forato
        Dim cIZSceneElementParent As ICApiIronCAD.IZSceneElement
        Dim cZMThMatrixToGShape As ICApiIronCAD.ZMathMatrix
        Dim cICMatrixToGShape As ICAOCommon.ICMatrix4d

        Dim dAngLinkAngle As Double

        Dim cICAOROTVec As New ICAOCommon.ICVector4d

        cIZSceneElementParent = cZrayResult.HitElement
        cZMThMatrixToGShape = cIZSceneElementParent.GetTransformToGlobal


        Dim cIZMirrored As Boolean = cZMThMatrixToGShape.Mirrored

        cICMatrixToGShape = GetMatrix4dFromArray(cZMThMatrixToGShape.Data, objPage)
        cICMatrixToGShape.GetVectorAxisAndAngle(cICAOROTVec, dAngLinkAngle)

        Dim cICVecHoleDirLocal As New ICAOCommon.ICVector4d

        cICVecHoleDirLocal.SetPosition(cICVecHoleDir.X, cICVecHoleDir.Y, cICVecHoleDir.Z)
        cICVecHoleDirLocal = cICMatrixToGShape.MultiplyByVector(cICVecHoleDirLocal)


        cICVecFastenerNormal.Epsilon = 0.001
        cICVecHoleDirLocal.Epsilon = 0.001

        If cICVecFastenerNormal.GetColinearStatus(cICVecHoleDirLocal) = ICAOCommon.ICVector4d.ICColinearStatus.cvcNotColinear Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns the screw's placement expressed in the frame of the element to drill. The screw's
    ''' position transform is combined with its parent's transform to global, giving the screw in
    ''' global space; then the inverse of each transform to parent along the hit element's chain is
    ''' applied, from the topmost ancestor down to the hit element itself.
    ''' </summary>
    Private Function GetHoleMatrix(cIZElmToDrill As ICApiIronCAD.IZElement, cIZDrillingElm As ICApiIronCAD.IZElement) As ICApiIronCAD.IZMathMatrix

        '       cIZElmToDrill : Element Hit
        '       cIZDrillingElm : Screw Element 

        Dim cIZParentElm As ICApiIronCAD.IZElement
        cIZParentElm = cIZDrillingElm.GetParent

        Dim cIZSceneElement As ICApiIronCAD.IZSceneElement
        Dim MPpH As ICApiIronCAD.IZMathMatrix

        cIZSceneElement = cIZParentElm

        MPpH = cIZSceneElement.GetTransformToGlobal


        Dim cIZSceneScrew As ICApiIronCAD.IZSceneElement
        Dim Mm As ICApiIronCAD.IZMathMatrix

        cIZSceneScrew = cIZDrillingElm

        Mm = cIZSceneScrew.GetPositionTransform

        Mm.MultiplyBy(MPpH)

        Dim dGlobalx As Double
        Dim dglobaly As Double
        Dim dglobalz As Double

        Mm.GetTranslation(dGlobalx, dglobaly, dglobalz)
        '-----------------------------------------------------------------

        Dim cIZPArray() As ICApiIronCAD.IZElement

        ' The chain holds the element to drill at index 0 and grows by one slot per ancestor;
        ' GetParent throwing or returning Nothing ends it.
        ReDim Preserve cIZPArray(0)
        cIZPArray(UBound(cIZPArray)) = cIZElmToDrill

        Do

            Try
                cIZElmToDrill = cIZElmToDrill.GetParent
            Catch ex As Exception
                cIZElmToDrill = Nothing
            End Try

            If Not cIZElmToDrill Is Nothing Then
                ReDim Preserve cIZPArray(UBound(cIZPArray) + 1)
                cIZPArray(UBound(cIZPArray)) = cIZElmToDrill
            End If

        Loop Until cIZElmToDrill Is Nothing

        ' Walking from the top index down to 0 undoes the outermost placement first and the hit
        ' element's own placement last.
        Dim iLevel As Integer

        'ciclo
        For iLevel = UBound(cIZPArray) To 0 Step -1

            Dim cIZS As ICApiIronCAD.IZSceneElement
            Dim cIZM As ICApiIronCAD.IZMathMatrix

            cIZS = cIZPArray(iLevel)
            cIZM = cIZS.GetTransformToParent
            cIZM.Invert()

            Mm.MultiplyBy(cIZM)

        Next iLevel

        GetHoleMatrix = Mm

    End Function

    ''' <summary>
    ''' The parts a ray from dP along dD crosses, nearest first: the part, the distance to where the
    ''' ray enters it and the thickness it runs through (page units; dP in metres). Parts bSkip names are left out.
    ''' </summary>
    Friend Function CrossedParts(ByVal cDocUtility As ICApiIronCAD.IZSceneDocUtility, ByVal dP() As Double, ByVal dD() As Double, ByVal bSkip As Func(Of ICApiIronCAD.IZElement, Boolean)) As List(Of Tuple(Of ICApiIronCAD.IZElement, Double, Double))
        ' dD has to be a unit vector and the parts have to lie within FAR_AWAY of dP, because dOut
        ' is measured back from dFar and equals the exit distance only when dP to dFar is exactly
        ' FAR_AWAY long.
        Dim lst As New List(Of Tuple(Of ICApiIronCAD.IZElement, Double, Double))
        Dim cUnits As New ICAOCommon.UnitUtils
        Const FAR_AWAY As Double = 10.0
        ' Both rays come back sorted nearest first. With dP at the origin, dD = (0,0,1) and a part
        ' from 0.02 to 0.05 along the axis, the forward ray enters at 0.02, so dIn = 0.02; the
        ' back ray from 10 meets the exit first, 9.95 away, so dOut = 0.05 and the thickness is
        ' 0.03, both then converted to page units.
        Dim dFar() As Double = {dP(0) + dD(0) * FAR_AWAY, dP(1) + dD(1) * FAR_AWAY, dP(2) + dD(2) * FAR_AWAY}
        ' The way back from far along the axis meets each part where the axis leaves it.
        Dim lstBack As List(Of ICApiIronCAD.IZRayTestResult) = RayTest(cDocUtility, dFar, {-dD(0), -dD(1), -dD(2)})
        For Each r As ICApiIronCAD.IZRayTestResult In RayTest(cDocUtility, dP, dD)
            Dim cElement As ICApiIronCAD.IZElement = r.HitElement
            If cElement Is Nothing OrElse cElement.Type <> ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then Continue For
            ' A part is hit where the ray enters it and again where it leaves it: the first hit is taken.
            If bSkip(cElement) OrElse lst.Any(Function(t) t.Item1 Is cElement) Then Continue For
            ' The back ray's first hit on the same element is its exit point, being the one
            ' nearest to dFar; a part the back ray never meets is left out.
            Dim rBack As ICApiIronCAD.IZRayTestResult = lstBack.FirstOrDefault(Function(b) b.HitElement Is cElement)
            If rBack Is Nothing Then Continue For
            Dim dIn As Double = Distance(dP, GlobalHitPoint(r))
            Dim dOut As Double = FAR_AWAY - Distance(dFar, GlobalHitPoint(rBack))
            ' dOut has to exceed dIn, so a zero or negative span is dropped; both distance and
            ' thickness go from system units to page units.
            If dOut > dIn Then lst.Add(Tuple.Create(cElement, cUnits.ConvertUnits(cDocUtility, dIn, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit), cUnits.ConvertUnits(cDocUtility, dOut - dIn, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)))
        Next
        Return lst
    End Function

    ''' <summary>
    ''' Unlike the Collection-based ray tests above, results are sorted, the radius is smaller and
    ''' no element is ignored. A Nothing array from the document gives an empty list, so callers can
    ''' always loop over the result.
    ''' </summary>
    Private Function RayTest(ByVal cDocUtility As ICApiIronCAD.IZSceneDocUtility, ByVal p() As Double, ByVal d() As Double) As List(Of ICApiIronCAD.IZRayTestResult)
        Dim ctx As New ICApiIronCAD.ZRayTestContext
        ctx.SortResults = True
        ctx.MaxHitNumber = 100
        ctx.RayPoint = New ICApiIronCAD.ZMathPoint(p(0), p(1), p(2))
        ctx.RayDirection = New ICApiIronCAD.ZMathVector(d(0), d(1), d(2))
        ctx.RayRadius = 0.000001
        ctx.RayTestRequestTypes = 22
        Dim res As New List(Of ICApiIronCAD.IZRayTestResult)
        Dim cArr As ICApiIronCAD.IZArray = cDocUtility.RayTest(ctx)
        Dim lCount As Integer = 0
        If cArr IsNot Nothing Then cArr.Count(lCount)
        For i As Integer = 0 To lCount - 1
            Dim r As ICApiIronCAD.IZRayTestResult = Nothing
            cArr.Get(i, r)
            res.Add(r)
        Next
        Return res
    End Function

    ' Hit points come in the hit part's coordinates.
    Private Function GlobalHitPoint(ByVal r As ICApiIronCAD.IZRayTestResult) As ICApiIronCAD.ZMathPoint
        ' The point is a new ZMathPoint built from the hit coordinates, so TransformBy leaves the
        ' ray result's own HitPoint as it was, and points from different parts end up in one
        ' global frame.
        Dim cPoint As New ICApiIronCAD.ZMathPoint(r.HitPoint.X, r.HitPoint.Y, r.HitPoint.Z)
        cPoint.TransformBy(CType(r.HitElement, ICApiIronCAD.IZSceneElement).GetTransformToGlobal())
        Return cPoint
    End Function

    ''' <summary>
    ''' Plain Euclidean distance between an array point and a ZMathPoint; both have to be in the
    ''' same frame and units, as CrossedParts ensures by passing global hit points.
    ''' </summary>
    Private Function Distance(ByVal p() As Double, ByVal q As ICApiIronCAD.ZMathPoint) As Double
        Return Math.Sqrt((p(0) - q.X) ^ 2 + (p(1) - q.Y) ^ 2 + (p(2) - q.Z) ^ 2)
    End Function
End Module
