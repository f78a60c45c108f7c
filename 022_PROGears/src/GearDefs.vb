Imports IronCADCOMInterop

''' <summary>Selection and shape type values, length units and gear families the placement and
''' dialog code name.</summary>
Public Module GearDefs
    ' Page.SelectedItems filters: selected instances (tree shapes) and selected shapes.
    Public Const SITYPE_INSTANCE As Integer = EyeSelectedItemsTypes.eyeSelectedParts
    Public Const SITYPE_SHAPE As Integer = EyeSelectedItemsTypes.eyeSelectedItemsShapes
    ' Shape type of a part.
    Public Const SHTYPE_PART As Integer = EyeShapeTypes.ePartShape
    ' Length units of Placement.GetMatrix4dFromArray: the hook's parent matrix, in system units,
    ' to the scene's units, as Utils.GetMatrix4dFromArray converts.
    Public Const eLenMM As UnitUtils.ICUnit = UnitUtils.ICUnit.icSystemUnit
    Public Const eLenIN As UnitUtils.ICUnit = UnitUtils.ICUnit.icSceneUnit

    ''' <summary>Family codes returned by Utils.GetFamilyOfComponent.</summary>
    Public Enum GearFamily
        icSPURGEAR = 0
        icRACKGEAR = 1
        icBEVELGEAR = 2
        icSPROCKET = 3
        icPULLEY = 4
    End Enum
End Module

''' <summary>Application helpers of the shared library, created by Utils.SetTexture (no member is
''' called).</summary>
Public Class AppUtils
End Class

''' <summary>Tooth outlines drawn into a sketch section.</summary>
Public Module GearUtils
    ''' <summary>Draws a closed outline of iTeeth teeth round the origin, roots on the circle of
    ''' diameter dblMinDiameter and tips on dblMaxDiameter (trapezoid teeth; in fast mode a polygon
    ''' on the tip circle with two sides per tooth).</summary>
    Public Sub CreateSpurProfile(ByVal objSection As Object, ByVal bFastMode As Boolean, ByVal iTeeth As Integer, _
                                 ByVal dblMinDiameter As Double, ByVal dblMaxDiameter As Double)
        If iTeeth < 1 Then Exit Sub
        Dim rMin As Double = dblMinDiameter / 2, rMax As Double = dblMaxDiameter / 2
        Dim dStep As Double = 2 * Math.PI / iTeeth
        objSection.SetStartPoint(rMax, 0)
        For i As Integer = 0 To iTeeth - 1
            Dim a As Double = i * dStep
            If bFastMode Then
                objSection.AddLineTo(rMax * Math.Cos(a + dStep / 2), rMax * Math.Sin(a + dStep / 2))
            Else
                ' tip from a to a + step/4, flank down, root from a + step/2 to a + 3/4 step, flank up
                objSection.AddLineTo(rMax * Math.Cos(a + dStep / 4), rMax * Math.Sin(a + dStep / 4))
                objSection.AddLineTo(rMin * Math.Cos(a + dStep / 2), rMin * Math.Sin(a + dStep / 2))
                objSection.AddLineTo(rMin * Math.Cos(a + 3 * dStep / 4), rMin * Math.Sin(a + 3 * dStep / 4))
            End If
            objSection.AddLineTo(rMax * Math.Cos(a + dStep), rMax * Math.Sin(a + dStep))
        Next
    End Sub
End Module
