' Lets the user pick a wire and one element, then creates linked copies of the element and spaces
' them along the wire's edges, either evenly or at a fixed step, and can turn each copy to follow
' the tangent and rotate it. StartShapeAlongWireCmd must run first: it sets the application, page,
' wire, element to place, edge array and edge count, then shows the dialog with this object as its
' tool. PlaceElementAlongWire can then run many times, and each run first deletes the previous
' copies. ConfirmPlacement or RemovePlacedElements finishes the job. EvaluateCurveWire turns a
' distance along the wire into a point on the right edge, walking the edges from the last index
' down to index 0.
Option Explicit On

Imports System.Windows.Forms
Imports interop
Imports LorraRia.Utils
Imports GARSAVIKUnits = IPROMain.IPROUnits

''' <summary>
''' Class that provides the tools to place an object along a wire 
''' </summary>
''' <remarks></remarks>
Public Class GARSAVIKPlaceShapeAlongWire

    Dim m_iWireIndex As Integer
    ''' <summary>
    ''' Number of edges in m_cIZArrayWires, filled by Count in StartShapeAlongWireCmd; every edge
    ''' loop runs from this minus one down to 0.
    ''' </summary>
    Dim m_iWiresCount As Integer
    ''' <summary>
    ''' Edges of the wire's body; index m_iWiresCount - 1 is treated as the start of the wire and
    ''' index 0 as its end.
    ''' </summary>
    Dim m_cIZArrayWires As ICApiIronCAD.IZArray
    Dim m_cIZWireElement As ICApiIronCAD.IZElement
    ''' <summary>
    ''' Element chosen for placement; its type decides the IntelliShape path in
    ''' IsElementAnIntelliShape, so it must be set before any placement method is called.
    ''' </summary>
    Dim m_cIZElmToPlace As ICApiIronCAD.IZElement
    ''' <summary>
    ''' Links made by the latest placement, indexed 0 to iNumber - 1 in the same order as the
    ''' distances along the wire; set to Nothing once they are removed or unlinked.
    ''' </summary>
    Dim m_cIZElmsPlaced As Array

    ''' <summary>
    ''' Assembly created on first need to hold the copies of non-IntelliShape elements; it is kept
    ''' between placement runs.
    ''' </summary>
    Dim m_cIZAssembly As ICApiIronCAD.IZAssembly
    Dim m_objApp As Object
    Dim m_cIZBaseApp As ICApiIronCAD.IZBaseApp
    Dim m_objPage As Object

    '-----------------------------------------
    ' - PUBLIC METHODS ---------------
    '-----------------------------------------

    ''' <summary>
    ''' Set the positional parameters of the element to place
    ''' </summary>
    ''' <param name="iNumber"></param>
    ''' <param name="dDist"></param>
    ''' <param name="bEqualDistribution"></param>
    ''' <remarks></remarks>
    Public Sub PlaceElementAlongWire(ByVal iNumber As Integer, ByVal dDist As Double, ByVal bEqualDistribution As Boolean, _
                                     ByVal bAlongTangent As Boolean, ByVal dAngleAroundX As Double, ByVal dAngleAroundZ As Double)
        Dim cIZDoc As ICApiIronCAD.IZSceneDoc
        cIZDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZPoint As ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZFirstDerivative As ICApiIronCAD.IZMathVector = Nothing
        Dim cIZSecondDerivative As ICApiIronCAD.IZMathVector = Nothing
        Dim cIZPart As ICApiIronCAD.IZPart = Nothing

        'Eliminate old placed elements (unlinked)
        If Not m_cIZElmsPlaced Is Nothing Then
            ' Removing with False keeps the assembly and deletes each link one by one, so calling
            ' this again to preview new settings does not pile up copies.
            If m_cIZElmsPlaced.Length > 0 Then
                RemovePlacedElements(False)
            End If
        End If

        ' One converter serves both ways: the fixed step goes from page units into system length,
        ' and each computed position goes back into page units.
        Dim cGARSAVIKUnits As New GARSAVIKUnits(m_cIZWireElement)

        Dim cIZWire As ICApiIronCAD.IZWire
        cIZWire = m_cIZWireElement
        Dim cIZSceneElementWire As ICApiIronCAD.IZSceneElement
        cIZSceneElementWire = m_cIZWireElement

        'Get Wire transformation
        Dim cIZMathMatrix As ICApiIronCAD.IZMathMatrix
        ' Edge evaluation gives points in the wire's own coordinates, so each placement matrix
        ' below is combined with this transform to land in the wire's parent space.
        cIZMathMatrix = cIZSceneElementWire.GetTransformToParent
 
        'Craete new matrx to place new elements along the wire
        Dim cIZMatrix As New ICApiIronCAD.ZMathMatrix


        Dim dStep As Double
        ' A normal part or assembly is copied into the assembly, iNumber links are made from that
        ' copy, and then the copy is removed after linking. An IntelliShape is linked directly
        ' from the original, which ConfirmPlacement later removes.
        If Not IsElementAnIntelliShape() Then
            If m_cIZAssembly Is Nothing Then
                m_cIZAssembly = cIZDoc.CreateAssembly
            End If
            'Copy element to place
            Dim cIZSceneElementToPlace As ICApiIronCAD.IZSceneElement
            cIZSceneElementToPlace = m_cIZElmToPlace
            Dim cIZElmsToPlace As Array
            cIZElmsToPlace = cIZSceneElementToPlace.CreateCopies(1, cIZMatrix)
            m_cIZAssembly.AddChild(cIZElmsToPlace(0))
            'Links place along wire
            Dim cIZSceneElementMaster As ICApiIronCAD.IZSceneElement
            cIZSceneElementMaster = cIZElmsToPlace(0)
            m_cIZElmsPlaced = cIZSceneElementMaster.CreateLinks(iNumber, cIZMatrix)
            Dim cIZElement As ICApiIronCAD.IZElement
            cIZElement = cIZElmsToPlace(0)
            cIZElement.Remove()
        Else
            Dim cIZSceneElementMaster As ICApiIronCAD.IZSceneElement
            cIZSceneElementMaster = m_cIZElmToPlace
            m_cIZElmsPlaced = cIZSceneElementMaster.CreateLinks(iNumber, cIZMatrix)
        End If

        'Calculate the step in which the elment will placed equally spaced
        If bEqualDistribution Then
            Dim dLen As Double
            cIZWire.GetLength(dLen)
            ' An open wire uses iNumber - 1 gaps so both ends get an element: length 100 and 5
            ' elements give step 25 at 0, 25, 50, 75, 100. A closed wire uses iNumber gaps so the
            ' last does not sit on the first: step 20 at 0 to 80.
            dStep = (dLen) / (iNumber - 1)
            If IsWireClosed() Then
                dStep = dLen / (iNumber)
            End If
            dDist = 0.0#
        Else
            ' The fixed spacing is entered in page units and converted to system length; the start
            ' is reset to 0, so the first element always sits at the start of the wire.
            dStep = cGARSAVIKUnits.ConvertUnits(Nothing, dDist, GARSAVIKUnits.ICUnit.UNIT_PAGEUNITS, GARSAVIKUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            dDist = 0.0#
        End If


        Dim cIZPointParamInterv As ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZFirstDerivParamInterv As ICApiIronCAD.IZMathVector = Nothing

        ' Each pass evaluates the current distance before moving it forward, so element i sits at
        ' i times dStep. The True/False result of EvaluateCurveWire is not checked, so on failure
        ' cIZPoint keeps its last value.
        For i = 0 To iNumber - 1

            'Calculate point and derivatives on wire
            EvaluateCurveWire(dDist, cIZPoint, cIZFirstDerivative, cIZSecondDerivative)
            dDist = dDist + dStep

            'Position element into the scene
            Dim cIZSceneElementCopy As ICApiIronCAD.IZSceneElement
            cIZSceneElementCopy = m_cIZElmsPlaced(i)
            Dim cTShape As Object
            ' The link is mapped to its shape on the page so that its instance shape can be moved
            ' with page-unit coordinates.
            cTShape = Utils.XformIZElementToTShape(m_objPage, cIZSceneElementCopy)
            Dim cInstanceSahpe As Object
            cInstanceSahpe = cTShape.instanceshape
            Dim cIZMathUtility As ICApiIronCAD.IZMathUtility
            cIZMathUtility = m_cIZBaseApp
            Dim cIZVector As ICApiIronCAD.IZMathVector
            cIZVector = cIZMathUtility.CreateMathVector(New Double() {cIZPoint.X, cIZPoint.Y, cIZPoint.Z})
            Dim cIZMat As ICApiIronCAD.IZMathMatrix
            cIZMat = cIZMathUtility.CreateTranslationMathMatrix(cIZVector)
            cIZMat.MultiplyBy(cIZMathMatrix)

            Dim dX As Double, dY As Double, dZ As Double
            ' The translation to the curve point, combined with the wire transform, gives the
            ' position in parent space; the three values are then converted to page units for
            ' SetShapePosition.
            cIZMat.GetTranslation(dX, dY, dZ)

            'Convert
            dX = cGARSAVIKUnits.ConvertUnits(Nothing, dX, GARSAVIKUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, GARSAVIKUnits.ICUnit.UNIT_PAGEUNITS)
            dY = cGARSAVIKUnits.ConvertUnits(Nothing, dY, GARSAVIKUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, GARSAVIKUnits.ICUnit.UNIT_PAGEUNITS)
            dZ = cGARSAVIKUnits.ConvertUnits(Nothing, dZ, GARSAVIKUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, GARSAVIKUnits.ICUnit.UNIT_PAGEUNITS)
            'set position
            Utils.SetShapePosition(cInstanceSahpe, dX, dY, dZ)

            ' The matrix maps the origin onto the curve point and the local X axis onto the first
            ' derivative, so the element's X axis follows the wire's direction. It replaces the
            ' position set just above with a full transform.
            If (bAlongTangent) Then
                Dim cIZPointSrc As ICApiIronCAD.IZMathPoint
                cIZPointSrc = cIZMathUtility.CreateMathPoint(New Double() {0.0#, 0.0#, 0.0#})
                Dim cIZVecSrc As ICApiIronCAD.IZMathVector
                cIZVecSrc = cIZMathUtility.CreateMathVector(New Double() {1.0#, 0.0#, 0.0#})
                cIZMat = cIZMathUtility.CreateMathMatrixTransformPointVectorTo(cIZPointSrc, cIZVecSrc, cIZPoint, cIZFirstDerivative)
                cIZMat.MultiplyBy(cIZMathMatrix)
                cIZSceneElementCopy.SetPositionTransform(cIZMat)
            End If

            ' An IntelliShape link lives inside its owner part, so the matrix is multiplied by the
            ' inverse of the part's transform to make it relative to that part. With bAlongTangent
            ' off, cIZMat is still the translation-only matrix. The geometry dirty flag marks the
            ' part for the Regenerate call after the loop.
            If (IsElementAnIntelliShape()) Then
                Dim cIZElement As ICApiIronCAD.IZElement
                cIZElement = m_cIZElmsPlaced(i)
                cIZElement = cIZElement.GetOwnerPart
                cIZPart = cIZElement
                Dim cIzSecElement As ICApiIronCAD.IZSceneElement
                cIzSecElement = cIZElement

                Dim cIZMathMatrixOwner As ICApiIronCAD.IZMathMatrix
                cIZMathMatrixOwner = cIzSecElement.GetTransformToParent
                cIZMathMatrixOwner.Invert()
                cIZMat.MultiplyBy(cIZMathMatrixOwner)
                cIZSceneElementCopy.SetPositionTransform(cIZMat)
                cIZElement.SetDirtyFlag(ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GEOMETRY)

            End If

            ' Extra rotations apply only in tangent mode and are turned from degrees into radians,
            ' so 90 becomes about 1.5708. The X rotation is applied before the Z rotation.
            If bAlongTangent And dAngleAroundX <> 0.0 Then

                cInstanceSahpe.rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePRxRotation, (Math.PI / 180) * dAngleAroundX)

            End If

            If bAlongTangent And dAngleAroundZ <> 0.0 Then

                cInstanceSahpe.rotate(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePRzRotation, (Math.PI / 180) * dAngleAroundZ)

            End If
        Next

        'if some IntelliShape has been placed, force redraw
        If Not cIZPart Is Nothing Then
            ' Only the owner part recorded on the last IntelliShape pass is regenerated and
            ' updated.
            cIZPart.Regenerate()
            cIZPart.Update()
        End If
        cIZDoc.Redraw()

    End Sub

    ''' <summary>
    ''' Method that unlink the placed elements along the wire
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UnlinkPlacedElements()

        ' If nothing was placed, reading Length on Nothing throws and the catch does nothing. The
        ' array is cleared only when every link was unlinked without error.
        Try
            For i As Integer = 0 To m_cIZElmsPlaced.Length - 1
                Dim cIZSceneElementLink As ICApiIronCAD.IZSceneElement = m_cIZElmsPlaced(i)
                cIZSceneElementLink.Unlink()
            Next
            m_cIZElmsPlaced = Nothing
        Catch ex As Exception
            'Nothing to do
        End Try

    End Sub

    ''' <summary>
    ''' Method that removes the placed elements along the wire
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub RemovePlacedElements(ByVal bDeleteAssembly As Boolean)

        ' With bDeleteAssembly set, the whole assembly is removed, but m_cIZAssembly still refers
        ' to it afterwards.
        Try
            If bDeleteAssembly Then
                If Not m_cIZAssembly Is Nothing Then
                    Dim cIZElmAssembly As ICApiIronCAD.IZElement
                    cIZElmAssembly = m_cIZAssembly
                    cIZElmAssembly.Remove()
                End If
            End If
            ' Links are removed one by one when the assembly is kept, and also for IntelliShapes,
            ' whose links are made from the original element rather than from the copy in the
            ' assembly. An error part way leaves m_cIZElmsPlaced as it was.
            If Not bDeleteAssembly Or IsElementAnIntelliShape() Then
                For i As Integer = 0 To m_cIZElmsPlaced.Length - 1
                    Dim cIZElement As ICApiIronCAD.IZElement = m_cIZElmsPlaced(i)
                    cIZElement.Remove()
                Next
            End If
            m_cIZElmsPlaced = Nothing
        Catch ex As Exception
            'Nothing to do
        End Try

    End Sub

    ''' <summary>
    ''' Method that links or unlink the new elements to place
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConfirmPlacement(ByVal bAssembly As Boolean, ByVal bLinked As Boolean)

        ' Unlinking happens before the assembly is taken apart, and it depends on m_cIZElmsPlaced
        ' still holding the links.
        If Not bLinked Then
            UnlinkPlacedElements()
        End If
        If Not bAssembly Then
            If Not m_cIZAssembly Is Nothing Then
                m_cIZAssembly.Disassemble()
            End If
        End If

        ' The IntelliShape original has its links placed along the wire, so it is removed here.
        ' For other elements only the temporary copy was removed, during placement.
        If IsElementAnIntelliShape() Then
            m_cIZElmToPlace.Remove()
        End If

    End Sub


    ''' <summary>
    ''' Return if the element to place ia an IntelliShape part
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsElementAnIntelliShape() As Boolean

        Dim bRet As Boolean = False

        ' Any type other than these four, including a wire, counts as an IntelliShape.
        ' m_cIZElmToPlace must not be Nothing.
        If Not m_cIZElmToPlace.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY And Not _
           m_cIZElmToPlace.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART And Not _
           m_cIZElmToPlace.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART And Not _
           m_cIZElmToPlace.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

            bRet = True
        Else

        End If


        Return bRet

    End Function

    ''' <summary>
    ''' Return true if the wire is closed
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsWireClosed() As Boolean
        Dim bRet As Boolean
        Dim cIZEdgeCurve As ICApiIronCAD.IZEdgeCurve = Nothing
        ' The start of the last-index edge is compared with the end of edge 0, the two ends of the
        ' wire in the order EvaluateCurveWire walks it.
        m_cIZArrayWires.Get(m_iWiresCount - 1, cIZEdgeCurve)
        Dim dParStart As Double = 0.0
        Dim dParEnd As Double = 0.0
        cIZEdgeCurve.GetParameterRange(dParStart, dParEnd)

        Dim cIZPointStart As ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZPointEnd As ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZFirstDerivativeStart As ICApiIronCAD.IZMathVector = Nothing
        Dim cIZFirstDerivativeEnd As ICApiIronCAD.IZMathVector = Nothing
        Dim cIZSecondDerivativeStart As ICApiIronCAD.IZMathVector = Nothing
        Dim cIZSecondDerivativeEnd As ICApiIronCAD.IZMathVector = Nothing

        cIZEdgeCurve.Evaluate(dParStart, cIZPointStart, cIZFirstDerivativeStart, cIZSecondDerivativeStart)
        m_cIZArrayWires.Get(0, cIZEdgeCurve)
        cIZEdgeCurve.GetParameterRange(dParStart, dParEnd)
        cIZEdgeCurve.Evaluate(dParEnd, cIZPointEnd, cIZFirstDerivativeEnd, cIZSecondDerivativeEnd)

        ' Coordinates are multiplied by 1000 and compared within 0.001, so each axis must match
        ' within 1e-6 in system units: 0.1 and 0.1000005 differ by 0.0005 after scaling and count
        ' as equal.
        If Math.Abs(cIZPointStart.X * 1000 - cIZPointEnd.X * 1000) < 0.001 Then
            If Math.Abs(cIZPointStart.Y * 1000 - cIZPointEnd.Y * 1000) < 0.001 Then
                If Math.Abs(cIZPointStart.Z * 1000 - cIZPointEnd.Z * 1000) < 0.001 Then
                    bRet = True
                Else
                    bRet = False
                End If
            Else
                bRet = False
            End If
        Else
            bRet = False
        End If

        Return bRet

    End Function

    ''' <summary>
    ''' Return the plane of the wire
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CalcWirePlaneMatrix() As ICApiIronCAD.IZMathMatrix

        Dim cIZWire As ICApiIronCAD.IZWire
        Dim dLen As Double
        cIZWire = m_cIZWireElement
        cIZWire.GetLength(dLen)

        Dim dStep As Double
        Dim dRetMat As ICApiIronCAD.IZMathMatrix

        'Take three points to calculate the perpendicular matrix
        dStep = dLen / 2.0
        ' An open wire is sampled at 0, L/2 and L. A closed wire uses 0, L/3 and 2L/3, because
        ' there the end point equals the start and would give two identical samples.
        If IsWireClosed() Then
            dStep = dLen / 3.0
        End If

        Dim dNumber As Double = 0.0#
        Dim cIZPoint1 As ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZPoint2 As ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZPoint3 As ICApiIronCAD.IZMathPoint = Nothing
        Dim cIZFirstDerivative As ICApiIronCAD.IZMathVector = Nothing
        Dim cIZSecondDerivative As ICApiIronCAD.IZMathVector = Nothing

        EvaluateCurveWire(dNumber, cIZPoint1, cIZFirstDerivative, cIZSecondDerivative)
        dNumber += dStep
        EvaluateCurveWire(dNumber, cIZPoint2, cIZFirstDerivative, cIZSecondDerivative)
        dNumber += dStep
        EvaluateCurveWire(dNumber, cIZPoint3, cIZFirstDerivative, cIZSecondDerivative)

        'Perpendicular is given by the equation ( r1-r2 ) * ( r1-r3) and it's result send into a unix vector
        Dim dUnixX As Double = (cIZPoint1.Y - cIZPoint2.Y) * (cIZPoint1.Z - cIZPoint3.Z) - _
                               (cIZPoint1.Z - cIZPoint2.Z) * (cIZPoint1.Y - cIZPoint3.Y)
        ' These three components form the cross product of (P1-P2) and (P1-P3), a normal to the
        ' plane through the samples. Three collinear samples give a zero vector.
        Dim dUnixY As Double = (cIZPoint1.Z - cIZPoint2.Z) * (cIZPoint1.X - cIZPoint3.X) - _
                               (cIZPoint1.X - cIZPoint2.X) * (cIZPoint1.Z - cIZPoint3.Z)
        Dim dUnixZ As Double = (cIZPoint1.X - cIZPoint2.X) * (cIZPoint1.Y - cIZPoint3.Y) - _
                               (cIZPoint1.Y - cIZPoint2.Y) * (cIZPoint1.X - cIZPoint3.X)

        'Create a zero point
        Dim cIZMathUtility As ICApiIronCAD.IZMathUtility
        cIZMathUtility = m_cIZBaseApp
        Dim cIZPointZero As ICApiIronCAD.IZMathPoint
        cIZPointZero = cIZMathUtility.CreateMathPoint(New Double() {0.0#, 0.0#, 0.0#})
        Dim cIZVectorUnix As ICApiIronCAD.IZMathVector
        cIZVectorUnix = cIZMathUtility.CreateMathVector(New Double() {0.0#, 0.0#, 1.0#})

        Dim cIZVector As ICApiIronCAD.IZMathVector
        cIZVector = cIZMathUtility.CreateMathVector(New Double() {dUnixX, dUnixY, dUnixZ})
        ' The result keeps the origin fixed and turns the Z axis onto the computed normal.
        dRetMat = cIZMathUtility.CreateMathMatrixTransformPointVectorTo(cIZPointZero, cIZVectorUnix, cIZPointZero, cIZVector)
        Return dRetMat

    End Function

    ''' <summary>
    ''' Evaluate the point given by a certain distance from start of wire
    ''' </summary>
    ''' <param name="dDistToEvaluate"></param>
    ''' <param name="cIZPoint"></param>
    ''' <param name="cIZFirstDerivative"></param>
    ''' <param name="cIZSecondDerivative"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function EvaluateCurveWire(ByVal dDistToEvaluate As Double, ByRef cIZPoint As ICApiIronCAD.IZMathPoint, _
                                        ByRef cIZFirstDerivative As ICApiIronCAD.IZMathVector, _
                                        ByRef cIZSecondDerivative As ICApiIronCAD.IZMathVector) As Boolean

        Dim bRet As Boolean = False
        Dim iCurve As Integer

        Try

            Dim cIZEdgeCurve As ICApiIronCAD.IZEdgeCurve = Nothing

            Dim dParStart As Double = 0.0
            Dim dParEnd As Double = 0.0
            Dim dLenCurve As Double = 0.0
            Dim dTotalLenth As Double = 0.0
            Dim i As Integer

            ' Edge lengths are added from the last index downward until the running total exceeds
            ' the distance, and that edge is chosen. If no total exceeds it, as at exactly the
            ' full length, the loop ends on edge 0 with iCurve at its default of 0, and the
            ' mapping below then yields that edge's end parameter. This is how an open wire's last
            ' equal-spaced element reaches the end.
            For i = m_iWiresCount - 1 To 0 Step -1

                m_cIZArrayWires.Get(i, cIZEdgeCurve)
                cIZEdgeCurve.GetParameterRange(dParStart, dParEnd)
                cIZEdgeCurve.GetLength(dParStart, dParEnd, dLenCurve)
                dTotalLenth += dLenCurve
                'Get the curve to evaluate
                If dTotalLenth > dDistToEvaluate Then
                    iCurve = i
                    Exit For
                End If
            Next

            ' cIZEdgeCurve is set whenever the wire has at least one edge; with none, the function
            ' returns False and leaves the outputs unchanged.
            If Not cIZEdgeCurve Is Nothing Then
                Dim dSum As Double = 0.0#
                Dim dParStartCurve As Double
                Dim dParEndCurve As Double
                Dim dLenCurve1 As Double
                ' The lengths of the edges walked before the chosen one are subtracted, which
                ' leaves the distance measured from the start of the chosen edge.
                For j As Integer = m_iWiresCount - 1 To iCurve + 1 Step -1
                    Dim cIZEdgeCurve1 As ICApiIronCAD.IZEdgeCurve = Nothing
                    m_cIZArrayWires.Get(j, cIZEdgeCurve1)
                    cIZEdgeCurve1.GetParameterRange(dParStartCurve, dParEndCurve)
                    cIZEdgeCurve1.GetLength(dParStartCurve, dParEndCurve, dLenCurve1)
                    dDistToEvaluate -= dLenCurve1
                Next

                Dim dA As Double
                Dim dB As Double
                'ax+b = y
                dA = ((dParEnd - dParStart) / dLenCurve)
                dB = dDistToEvaluate * dA + dParStart

                'Get the point an derivatives of the wire
                cIZEdgeCurve.Evaluate(dB, cIZPoint, cIZFirstDerivative, cIZSecondDerivative)

                bRet = True
            End If
        Catch ex As Exception
            bRet = False
        End Try

        Return bRet

    End Function

    ''' <summary>
    '''  method that start the shape along wire, here the first element is searched and get,
    '''  also the wire element is get, and the dialog to place
    '''   parameters of placement 
    ''' </summary>
    ''' <param name="objICApp"></param>
    ''' <param name="objSelectedItems"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Function StartShapeAlongWireCmd(ByVal objICApp As Object, ByVal objSelectedItems As Object) As Boolean

        Dim bRet As Boolean = False

        m_objApp = objICApp
        m_objPage = m_objApp.activepage

        ' The base application is read from the ZIronCADApp property first, then from ZInovateApp.
        ' If both fail, the method returns False without any message.
        Try
            m_cIZBaseApp = m_objApp.ZIronCADApp
        Catch ex As Exception
            Try
                m_cIZBaseApp = m_objApp.ZInovateApp
            Catch ex1 As Exception
            End Try
        End Try

        If Not m_cIZBaseApp Is Nothing Then

            ' Get the active document
            Dim cIZAssembly As ICApiIronCAD.IZAssembly
            Dim cIZDoc As ICApiIronCAD.IZSceneDoc
            cIZDoc = m_cIZBaseApp.ActiveDoc

            Dim iSelItemsCount As Integer
            iSelItemsCount = objSelectedItems.count
            ' The selection is indexed from 1. A wire element becomes the path, and any other
            ' element becomes the element to place, so when several are selected the last one
            ' wins.
            For x = 1 To iSelItemsCount
                Dim cShape As Object = Nothing
                cShape = objSelectedItems.Item(x)
                Dim cIZElmToPlaceAlongWire As ICApiIronCAD.IZElement
                cIZElmToPlaceAlongWire = Utils.XFormTShapeToIZElement(cShape)
                If cIZElmToPlaceAlongWire.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_WIRE Then
                    m_cIZWireElement = cIZElmToPlaceAlongWire
                Else
                    m_cIZElmToPlace = cIZElmToPlaceAlongWire
                End If
            Next

            ' A missing wire or missing element stops the command with a message and returns
            ' False.
            If m_cIZWireElement Is Nothing Or m_cIZElmToPlace Is Nothing Then
                MessageBox.Show(My.Resources.SN_NOVALIDSELECTION_ALONGWIRE(), "LorraRia", _
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            Dim cWire As ICApiIronCAD.IZWire
            cWire = m_cIZWireElement
            Dim cIZBodyWire As ICApiIronCAD.IZBody
            cIZBodyWire = cWire.GetBody(True)
            m_cIZArrayWires = cIZBodyWire.GetEdges
            ' Count writes the edge number into this variable; it is set to -1 beforehand.
            m_iWiresCount = -1
            m_cIZArrayWires.Count(m_iWiresCount)

            ' AnalizeWires only writes diagnostics; placement does not depend on it.
            AnalizeWires()

            ' The dialog opens non-modally, owned by the application window, and gets this object
            ' so it can reach the placement methods; the function returns True at once.
            Dim dlgPlaceAlongWire As New dlgShapeAlongWire
            Dim iHwnd As Integer = m_objApp.hwnd
            Dim ohwndwrapper As New Win32HWNDWrapper(CType(iHwnd, IntPtr))
            dlgPlaceAlongWire.PlaceShapeTool = Me
            dlgPlaceAlongWire.Show(ohwndwrapper)
            bRet = True

        End If

        Return bRet

    End Function

    ''' <summary>
    ''' only analize the edges of wire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AnalizeWires()

        Dim dWireLenght As Double = 0.0#
        Dim cIZWire As ICApiIronCAD.IZWire
        cIZWire = m_cIZWireElement
        cIZWire.GetLength(dWireLenght)
        dWireLenght *= 1000

        ' Each edge's length, parameter range, end points and derivatives go to the Debug output,
        ' with lengths and coordinates scaled by 1000, in the same last-to-first order used
        ' elsewhere.
        For i = m_iWiresCount - 1 To 0 Step -1
            Dim cIZEdgeCurve As ICApiIronCAD.IZEdgeCurve = Nothing
            m_cIZArrayWires.Get(i, cIZEdgeCurve)
            Dim dParStart As Double = 0.0#
            Dim dParEnd As Double = 0.0#
            Dim dLenEdge As Double = 0.0#
            cIZEdgeCurve.GetParameterRange(dParStart, dParEnd)
            cIZEdgeCurve.GetLength(dParStart, dParEnd, dLenEdge)
            dLenEdge *= 1000
            Dim cIZPoint As ICApiIronCAD.IZMathPoint = Nothing
            Dim cIZFirstDerivative As ICApiIronCAD.IZMathVector = Nothing
            Dim cIZSecondDerivative As ICApiIronCAD.IZMathVector = Nothing
            cIZEdgeCurve.Evaluate(dParStart, cIZPoint, cIZFirstDerivative, cIZSecondDerivative)
            Debug.Print("Len : " & CStr(dLenEdge) & "   ParStart:  " & CStr(dParStart) & "   ParEnd:   " & CStr(dParEnd))
            Debug.Print("StartX:  " & CStr(cIZPoint.X * 1000) & "    StartY:  " & CStr(cIZPoint.Y * 1000) & "    StartZ:  " & CStr(cIZPoint.Z * 1000))
            cIZEdgeCurve.Evaluate(dParEnd, cIZPoint, cIZFirstDerivative, cIZSecondDerivative)
            Debug.Print("EndX:  " & CStr(cIZPoint.X * 1000) & "    EndY:  " & CStr(cIZPoint.Y * 1000) & "    EndZ:  " & CStr(cIZPoint.Z * 1000))
            Debug.Print("-")
            Debug.Print("DFirstX:  " & CStr(cIZFirstDerivative.X) & "    DFirstY:  " & CStr(cIZFirstDerivative.Y) & "    DFirstZ:  " & CStr(cIZFirstDerivative.Z))
            Debug.Print("DFSecX:  " & CStr(cIZSecondDerivative.X) & "    DDFSecY:  " & CStr(cIZSecondDerivative.Y) & "    DDFSecZ:  " & CStr(cIZSecondDerivative.Z))
            Debug.Print("")
            Debug.Print("")
        Next

    End Sub
    ''' <summary>
    ''' Find the angle betwen two vectors (Simple)
    ''' </summary>
    ''' <param name="cVec1"></param>
    ''' <param name="cVec2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AngleBetween(ByVal cVec1 As ICApiIronCAD.IZMathVector, _
                                          ByVal cVec2 As ICApiIronCAD.IZMathVector) As Double

        ' Returns degrees. Zero-length vectors give 0, and the cosine is rounded to 5 places and
        ' clamped, so any value outside -1 to 1 also gives 0. For (1,0,0) and (0,1,0) the dot
        ' product is 0, giving 90.
        If Not IsZeroWithinTolerance(cVec1.Length) And _
           Not IsZeroWithinTolerance(cVec2.Length) Then
            Dim dDcos As Double = Math.Round(cVec2.Dot(cVec1) / (cVec2.Length * cVec1.Length), 5)
            If dDcos > 1 Or dDcos < -1 Then Return 0.0
            Return Math.Acos(dDcos) * (180 / Math.PI)
        Else
            Return 0.0
        End If

    End Function

    ''' <summary>
    ''' Values whose magnitude is below 0.00001 count as zero; the ByRef argument is only read,
    ''' never changed.
    ''' </summary>
    Private Function IsZeroWithinTolerance(ByRef Value As Double) As Boolean

        ' Tolerance value = .00001
        Return Math.Abs(Value) < 0.00001

    End Function

End Class
