' Builds and rebuilds threaded boss and run-out solids inside the selected IronCAD part through
' its COM interface. CreaBossThread converts the stored diameter, pitch, edge, run-out and length
' fields into page units. It then sizes the shape's sizebox, draws a circular profile for the
' inner diameter, and sets finish, sizebox and taper variables according to the style in m_intSm.
' updateRunOutShape empties the run-out profile and has CreaRunOut redraw it before updating the
' shape and its page. The two lookup functions find a child shape by system id, and
' getTaperReshape reads a shape's radius taper.
Imports System.Math
Imports IronCADCOMInterop

Partial Public Class PShape
    Inherits ICAOCommon.IC2DProjectedThreads

    'BossThread Interface Public Functions
    Private Function getTaperReshape(ByVal objShape As Object) As Double
        ' The taper is taken as an absolute value, and anything at or below 0.0001 counts as no
        ' taper: a stored -0.00005 returns 0, while -0.3 returns 0.3.
        Dim radtaper As Double = Math.Abs(objShape.Components(CType(14, EyeShapeComponentTypes)).Item(1).Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper).Value)
        If radtaper > 0.0001 Then
            Return radtaper
        Else
            Return 0
        End If

    End Function

    Private Function updateRunOutShape() As Boolean
        Try
            ' The profile's line components are cleared first so that CreaRunOut draws into an
            ' empty profile rather than adding to the old geometry.
            Dim objprofile As Object = m_objRunOutIShape.Components(CType(15, EyeShapeComponentTypes)).Item(1).profile
            If objprofile.Components(EyeShapeComponentTypes.eyeShapeComponentTypeLine).Count > 0 Then

                ' The count is read once before the loop, and each pass removes whatever is now
                ' Item(1), so after Count passes every line is gone. Removing by the loop counter
                ' instead would skip items as the collection shrinks.
                Dim iComponentTypeLine As Integer = objprofile.Components(EyeShapeComponentTypes.eyeShapeComponentTypeLine).Count

                Dim intIndexRunOutComponent As Integer
                For intIndexRunOutComponent = 1 To iComponentTypeLine

                    objprofile.Components(EyeShapeComponentTypes.eyeShapeComponentTypeLine).Remove(objprofile.Components(EyeShapeComponentTypes.eyeShapeComponentTypeLine).Item(1))

                Next
            End If

            ' If CreaRunOut fails, nothing is updated and the function ends without an explicit
            ' return, which gives False, the same result as a thrown exception.
            If CreaRunOut() = True Then
                m_objRunOutIShape.update()
                m_objRunOutIShape.page.update()
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Scans the direct children of the part's first component of type 23 and returns the first
    ''' boss thread shape whose systemid equals iID, or Nothing when none matches. getRunOutShape
    ''' does the same for run-out shapes.
    ''' </summary>
    Private Function getBossThreadShape(ByVal iID As Integer) As Object
        getBossThreadShape = Nothing
        Dim objSolidShape As Object = m_objPartSelected.Components(CType(23, EyeShapeComponentTypes)).Item(1)
        Dim iCountChildren As Integer = objSolidShape.Shapes.count
        For index As Integer = 1 To iCountChildren
            Dim obj As Object = objSolidShape.Shapes.item(index)
            If IsBossThreadIShape(obj) = True Then
                If obj.systemid = iID Then
                    Return obj
                End If
            End If
        Next
    End Function

    Private Function getRunOutShape(ByVal iID As Integer) As Object
        getRunOutShape = Nothing
        Dim objSolidShape As Object = m_objPartSelected.Components(CType(23, EyeShapeComponentTypes)).Item(1)
        Dim iCountChildren As Integer = objSolidShape.Shapes.count
        For index As Integer = 1 To iCountChildren
            Dim obj As Object = objSolidShape.Shapes.item(index)
            If IsRunOutIShape(obj) = True Then
                If obj.systemid = iID Then
                    Return obj
                End If
            End If
        Next
    End Function

    Private Function CreaBossThread() As Boolean
        Dim objSolidParent As Object
        Dim objSolidChild As Object
        Dim objSizeboxChild As Object
        Dim dblXPoint As Double
        Dim dblYPoint As Double
        Dim dblZPoint As Double
        Dim unitUtils As New ICAOCommon.UnitUtils
        Dim dblRealD As Double, dblRealLb As Double, dblRealLo As Double, dblReal2Sw As Double, dblRealL As Double, dblRealL2 As Double
        ' Metric values are used as stored except the pitch: with m_bIsEnglisUnit it holds threads
        ' per inch, so 20 becomes 1/20 = 0.05 inch in page units. A zero pitch is left as is,
        ' which avoids dividing by zero. The imperial branch converts every value from inches.
        If Not m_bIsImperial Then
            dblRealD = m_dblD
            dblReal2Sw = m_dG2
            dblRealLb = m_dblP
            dblRealL = m_dblEdge
            dblRealLo = m_dLenRunOut
            If m_bIsEnglisUnit AndAlso m_dblP <> 0 Then dblRealLb = Utils.InchesToPageUnits(m_objPage, 1 / m_dblP)
        Else
            dblRealD = unitUtils.ConvertUnits(m_objPage, m_dblD, ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)
            dblReal2Sw = unitUtils.ConvertUnits(m_objPage, m_dG2, ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)
            dblRealLb = unitUtils.ConvertUnits(m_objPage, m_dblP, ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)
            dblRealL = unitUtils.ConvertUnits(m_objPage, m_dblEdge, ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)
            dblRealLo = unitUtils.ConvertUnits(m_objPage, m_dLenRunOut, ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)

        End If
        ' Length has its own unit flag, and only when that flag is 1 is m_dblL read as inches.
        If m_iUnitLenght = 1 Then
            dblRealL2 = unitUtils.ConvertUnits(m_objPage, m_dblL, ICAOCommon.UnitUtils.ICUnit.icInch, ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)
        Else
            dblRealL2 = m_dblL
        End If

        'Internal Diameter 
        If m_intSm = 1 Or m_intSm = 3 Then dblRealL2 = dblRealL2 + (dblRealLb) / 2
        ' Styles 1 and 3 lengthen the thread by half a pitch before the sizebox is set. For
        ' example, diameter 10, length 20, pitch 1.5, run-out 2 and style 1 give radius 5 and
        ' length 20.75 - 2 = 18.75.
        Utils.InitializeSizebox(m_objIShape, dblRealD / 2, dblRealD / 2, dblRealL2 - dblRealLo)

        objSolidParent = m_objIShape.Components(CType(15, EyeShapeComponentTypes)).Item(1).profile
        Dim dblSizeLine As Double = unitUtils.ConvertUnits(m_objPage, 0.1, CType(1, ICAOCommon.UnitUtils.ICUnit), ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)
        ' The inner diameter is the nominal diameter reduced by the pitch times dblSizeLine per
        ' millimetre (a tenth of the pitch in any page unit).
        Dim dblExttD As Double = dblRealD - dblSizeLine * dblRealLb / MillimetersToPageUnits(m_objPage, 1)
        ' The profile gets a single circle centred on the origin, with half the inner diameter as
        ' its radius.
        objSolidChild = objSolidParent.Components(EyeShapeComponentTypes.eyeShapeComponentTypeLine).Add
        objSolidChild.SetStartPoint(0, 0)
        objSolidChild.AddEllipse(0, 0, dblExttD / 2)


        ' Half the diameter and half the run-out-reduced length, converted by PageUnitsToCent, are
        ' handed to SetSurfaceFinishThread together with the diameter and pitch.
        dblXPoint = Utils.PageUnitsToCent(m_objPage, dblRealD / 2)
        dblYPoint = dblXPoint
        dblZPoint = Utils.PageUnitsToCent(m_objPage, (dblRealL2 - dblRealLo) / 2)

        'ristoro
        m_objIShape.Update()
        ' After the update the sizebox is reset. objSolidChild is then switched from the profile
        ' line to the component of type 14, and that same component receives the taper values in
        ' the Select Case below.
        m_objIShape.ResetSizeBox()
        objSolidChild = m_objIShape.Components(CType(14, EyeShapeComponentTypes)).Item(1)
        objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableThreadTurns).Value = EyeActivatedEditHandles.eyeNone

        SetSurfaceFinishThread(m_objIShape, dblXPoint, dblYPoint, dblZPoint, dblRealD, dblRealLb)
        objSizeboxChild = m_objIShape.Components(EyeShapeComponentTypes.eyeShapeComponentTypeSizebox).Item(1)
        ' Side angle 0 and resized-side mode are set, followed by another update and sizebox
        ' reset.
        objSizeboxChild.Variable(EyeSizeboxComponentVariables.eyeVariableSideAngle).Value = 0
        objSizeboxChild.Variable(EyeSizeboxComponentVariables.eyeVariableSideMode).Value = EyeSizeboxDisplayTypes.eyeSizeboxSideModeResizedSide
        m_objIShape.Update()
        m_objIShape.ResetSizeBox()
        'End rispito
        Select Case m_intSm
            ' Style 0 clears all four taper values, so switching style leaves nothing behind from
            ' an earlier build. These writes, like those of every style, come after the last
            ' Update call in this method.
            Case 0
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle1).Value = 0
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle2).Value = 0
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper1).Value = 0
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper2).Value = 0
            Case 1
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle1).Value = dblRealLb / 2
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle2).Value = dblRealLb / 2
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper1).Value = 0
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper2).Value = 0
            Case 2
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle1).Value = 0
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle2).Value = 0
                ' For example, pitch 1.5 and edge 0.5 give radius tapers of 0.25 and 0.5.
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper1).Value = (dblRealLb - dblRealL) / 4
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper2).Value = (dblRealLb - dblRealL) / 2
            Case 3
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle1).Value = dblRealLb / 2
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableTaperAngle2).Value = dblRealLb / 2
                ' Style 3 takes its radii from the pitch minus the edge, as style 2 does.
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper1).Value = (dblRealLb - dblRealL) / 4
                objSolidChild.Variable(EyeSolidComponentVariables.eyeVariableRadiusTaper2).Value = (dblRealLb - dblRealL) / 2
        End Select
        ' No path returns False, so the method reports success once the values are written.
        Return True
    End Function

End Class
