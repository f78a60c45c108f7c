' Builds a groove cut on a hole object by redrawing the 2D profile of its boundary component.
' CreateFormaH and CreateFormaAB follow the same order: size the box, set the callout and name,
' empty the profile, draw one closed shape from the class's m_ fields, then set the solid to
' subtract and update. m_bInner chooses between a profile anchored at the axis and one running
' from outside the diameter. Both functions return True on every path that completes.
Imports System.Runtime.InteropServices
Imports IronCADCOMInterop
Imports IPRODeclares

Partial Public Class Grooves
    Inherits ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Draws an H-form profile: a straight run, a sloped run, an arc computed from m_r, then a
    ''' vertical wall at the radius. iDirection multiplies every y coordinate, so a negative value
    ''' mirrors the profile across the x axis.
    ''' </summary>
    Private Function CreateFormaH(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean
        Dim objFilletComp As Object
        Dim objProfile As Object
        Dim objComp As Object
        Dim objVar As Object
        Dim objShape As Object

        Dim dblSpace As Double
        Dim iIndex As Integer

        Dim dbla As Double

        Dim dblAngle As Double
        Dim dblAngle1 As Double

        dblSpace = (m_b) * 3
        ' The margin ends up as 6 whatever m_b holds; with dblDiam 20 the outer edge of the size
        ' box and profile sits at x = 16.
        dblSpace = 6

        ' Initialize the Combine
        Utils.InitializeSizebox(objHole, dblDiam / 2 + dblSpace, dblDiam / 2 + dblSpace, m_b)

        '   Init Callout
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & m_r & "x" & CStr(m_t)

        '   Init Name
        objHole.Name = "Groove " & m_strCallout

        ' Only the first boundary component is used; its profile is the sketch that gets
        ' rewritten.
        objFilletComp = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBoundaryType).Item(1)
        objProfile = objFilletComp.Profile

        ' Remove already present shapes
        ' leaving only the basic shape from the catalog
        If objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Count > 0 Then
            ' The For bound is read once at loop start and Item(1) is removed each pass, so the
            ' collection empties from the front until no shape remains.
            For iIndex = 1 To objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Count
                objComp = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Item(1)
                objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Remove(objComp)
            Next iIndex
        End If

        ' Resetting the profile to the origin makes the coordinates below relative to the hole
        ' axis.
        Utils.SetShapePosition(objProfile, 0, 0, 0)

        ' Horizontal run of a 15-degree flank: m_t = 1 gives 1 / tan 15° ≈ 3.73; the same formula
        ' turns m_t1 into dblAngle1.
        dbla = m_t / Math.Tan(15 * (2 * Math.PI / 360))
        dblAngle1 = m_t1 / Math.Tan(15 * (2 * Math.PI / 360))

        ' A single new shape holds all segments; each branch ends back at its start point, so the
        ' outline is closed.
        objShape = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Add
        If Not m_bInner Then
            objShape.SetStartPoint(dblDiam / 2 + dblSpace, 0)
            objShape.AddLineTo(dblDiam / 2 + m_c - m_t, 0)
            objShape.AddLineTo(dblDiam / 2 + m_c - m_t - dblAngle1, -m_t1 * iDirection)
            ' The arc value comes from the Utils helper using both endpoints and m_r, and is
            ' multiplied by iDirection so that mirroring also flips the arc's side.
            dblAngle = Utils.calcEllipticalRatioUsingRadius(dblDiam / 2 + m_c - m_t - dblAngle1, -m_t1 * iDirection, _
                                                        dblDiam / 2 - m_t, (m_b - dbla) * iDirection, m_r)
            objShape.AddArcTo(dblDiam / 2 - m_t, (m_b - dbla) * iDirection, dblAngle * iDirection)
            objShape.AddLineTo(dblDiam / 2, m_b * iDirection)
            objShape.AddLineTo(dblDiam / 2, (m_b * 3) * iDirection)
            objShape.AddLineTo(dblDiam / 2 + dblSpace, (m_b * 3) * iDirection)
            objShape.AddLineTo(dblDiam / 2 + dblSpace, 0)
        Else
            ' The inner profile starts on the axis (x = 0) and covers everything up to the groove,
            ' so the subtraction removes material inside the diameter.
            objShape.SetStartPoint(0, 0)
            objShape.AddLineTo(dblDiam / 2 - (m_c - m_t), 0)
            objShape.AddLineTo(dblDiam / 2 - (m_c - m_t) + dblAngle1, m_t1 * iDirection)
            dblAngle = Utils.calcEllipticalRatioUsingRadius(dblDiam / 2 - (m_c - m_t) + dblAngle1, m_t1 * iDirection, _
                                                        dblDiam / 2 + m_t, (m_b - dbla) * iDirection, m_r)
            objShape.AddArcTo(dblDiam / 2 + m_t, (m_b - dbla) * iDirection, dblAngle * iDirection)
            objShape.AddLineTo(dblDiam / 2, m_b * iDirection)
            objShape.AddLineTo(dblDiam / 2, (m_b * 3) * iDirection)
            objShape.AddLineTo(0, (m_b * 3) * iDirection)
            objShape.AddLineTo(0, 0)
        End If

        ' Edit handles are turned off and the operation is set to subtract, so the closed profile
        ' removes material rather than adding it.
        objVar = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSolidType).Item(1)
        objVar.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandlesOff
        objVar.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeShapeType).value = IronCADCOMInterop.EyeShapeOperationTypes.eyeSubtract
        ' Update rebuilds the solid from the new profile; ResetSizeBox is then called on the
        ' updated geometry.
        objHole.Update()
        objHole.ResetSizeBox()

        CreateFormaH = True

    End Function

    ''' <summary>
    ''' Draws an AB-form profile of straight segments with fillets of radius m_r at vertices 2 and 4
    ''' of the shape, using the same iDirection mirroring as CreateFormaH.
    ''' </summary>
    Private Function CreateFormaAB(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean
        Dim objFilletComp As Object
        Dim objProfile As Object
        Dim objComp As Object
        Dim objShape As Object
        Dim objVar As Object

        Dim dblSpace As Double
        Dim iIndex As Integer

        Dim dbla As Double

        dblSpace = Me.m_b * 3
        dblSpace = 6

        'Initialize the Combine
        Utils.InitializeSizebox(objHole, dblDiam / 2 + dblSpace, dblDiam / 2 + dblSpace, m_b)

        ' Init Callout
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & " " & m_r & "x" & m_t

        ' Init Name
        objHole.Name = "Groove " & m_strCallout

        objFilletComp = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeBoundaryType).Item(1)
        objProfile = objFilletComp.Profile

        ' Remove already present shapes
        ' leaving only the basic shape from the catalog
        If objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Count > 0 Then
            For iIndex = 1 To objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Count
                objComp = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Item(1)
                objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Remove(objComp)
            Next iIndex
        End If

        Utils.SetShapePosition(objProfile, 0, 0, 0)

        ' Horizontal offset of a 30-degree edge over the height m_b − m_c: m_b = 2 and m_c = 1
        ' give 1 × tan 30° ≈ 0.577. Only the inner branch uses it.
        dbla = (Me.m_b - Me.m_c) * Math.Tan(30 * (2 * Math.PI / 360))

        objShape = objProfile.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeShapeType).Add

        If Not Me.m_bInner Then
            ' MOLE CON FORMA AB
            objShape.SetStartPoint(dblDiam / 2 + dblSpace, 0)
            objShape.AddLineTo(dblDiam / 2 - m_t, 0)
            ' The vertical step goes from y = 0 to m_c, then the slant rises to m_b at the radius.
            objShape.AddLineTo(dblDiam / 2 - m_t, m_c * iDirection)
            objShape.AddLineTo(dblDiam / 2, m_b * iDirection)
            objShape.AddLineTo(dblDiam / 2 + dblSpace, m_b * iDirection)
            objShape.AddLineTo(dblDiam / 2 + dblSpace, 0)
            objShape.AddFilletAt(2, m_r)
            objShape.AddFilletAt(4, m_r)
        Else
            ' PERNO CON FORMA AB
            objShape.SetStartPoint(0, 0)
            objShape.AddLineTo(dblDiam / 2 + m_t, 0)
            objShape.AddLineTo(dblDiam / 2 + m_t, m_c * iDirection)
            objShape.AddLineTo(dblDiam / 2 + m_t - dbla, m_b * iDirection)
            objShape.AddLineTo(0, m_b * iDirection)
            objShape.AddLineTo(0, 0)
            objShape.AddFilletAt(2, m_r)
            objShape.AddFilletAt(4, m_r)
        End If

        objVar = objHole.Components(IronCADCOMInterop.EyeShapeComponentTypes.eyeSolidType).Item(1)
        objVar.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeActivatedEditHandles).Value = IronCADCOMInterop.EyeActivatedEditHandles.eyeEditHandlesOff
        objVar.Variable(IronCADCOMInterop.EyeSolidComponentVariables.eyeShapeType).value = IronCADCOMInterop.EyeShapeOperationTypes.eyeSubtract
        objHole.Update()
        objHole.ResetSizeBox()

        CreateFormaAB = True

    End Function

    ''' <summary>
    ''' Converts millimeters to centimeters, for example 25 becomes 2.5.
    ''' </summary>
    Private Function GetValueInSystemUnits(ByVal Value As Double) As Double
        Dim objUnitUtils As New ICAOCommon.UnitUtils
        GetValueInSystemUnits = objUnitUtils.ConvertUnits(Nothing, Value, ICAOCommon.UnitUtils.ICUnit.icMetricMillimeters, ICAOCommon.UnitUtils.ICUnit.icMetricCentimeters)
        objUnitUtils = Nothing
    End Function

End Class
