' Cuts groove shapes into a hole shape by rebuilding the profile of its solid. Each function first
' sizes the shape with InitializeSizebox and names it from the callout. It then removes every
' existing line string from the profile and draws one new closed outline in the profile's X/Y
' plane. CreateFormaF draws a polyline and rounds two corners with fillets, while CreateFormaG
' uses one arc. m_bInner picks the outer or inner outline, and iDirection scales every Y value.
' Last, the function sets the hole operation to a full subtract and calls Update and then
' ResetSizeBox.
Imports System.Runtime.InteropServices
Imports IronCADCOMInterop
Imports IronCADCOMInterop.EyeShapeComponentTypes
Imports IronCADCOMInterop.EyeSolidComponentVariables
Imports IronCADCOMInterop.EyeShapeOperationTypes
Imports System.Math

Imports ICAOCommon

Partial Public Class Grooves
    Inherits ICAOCommon.IC2DProjectedThreads

#Region "Class Member Declarations"
#End Region
    ''' <summary>
    ''' The function sets its result to True at its end, and no shown path sets it to False, so
    ''' callers get no failure signal from the Boolean.
    ''' </summary>
    Private Function CreateFormaF(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean
        Dim blnAns As Boolean
        Dim objSolid As Object
        Dim objProfile As Object
        Dim objTrack As Object
        Dim objLine As Object
        Dim i As Integer

        Dim dblVAlue As Double, dblLPoint As Double, dblTDelta As Double, dblT1Delta As Double, collbuf As Collar_Data
        Dim arrCollar As Collar_Data()

        Dim dblPlugout As Double

        dblPlugout = m_b * 3
        dblPlugout = 6
        ' The size box is given the radius plus dblPlugout as both of its first two extents and
        ' m_b as the third, so it spans past the outline's outer edge at X = radius + dblPlugout.
        InitializeSizebox(objHole, (dblDiam / 2) + dblPlugout, (dblDiam / 2) + dblPlugout, m_b)

        ' The callout is built by string concatenation, so m_r and m_t appear in VB's default
        ' number formatting, for example "…2.5x1.2".
        m_strCallout = m_strStandard & " " & m_strGrooveLabel & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout
        objSolid = objHole.Components(eyeShapeSolid).Item(1)

        objProfile = objSolid.Profile
        If objProfile.Components(eyeShapeLineString).Count > 0 Then
            ' Count is read once when the loop starts, and Item(1) is removed on each pass, so the
            ' loop empties the collection even though indices shift after each Remove.
            For i = 1 To objProfile.Components(eyeShapeLineString).Count
                objTrack = objProfile.Components(eyeShapeLineString).Item(1)
                objProfile.Components(eyeShapeLineString).Remove(objTrack)
            Next
        End If
        SetShapePosition(objProfile, 0, 0, 0)
        ' The Y offset of a slanted edge equals the X run divided by the tangent of its angle.
        ' With m_t = 0.5, tan 15° ≈ 0.2679 gives dblTDelta ≈ 1.866.
        dblTDelta = m_t / Tan(15 * (PI / 180))
        dblT1Delta = m_t1 / Tan(13 * (PI / 180))
        ' After the clearing loop this new line string is the only one in the profile, so the
        ' fillet indices below refer to its vertices alone.
        objTrack = objProfile.Components(eyeShapeLineString).Add

        If Not m_bInner Then
            ' The outer outline starts and ends at radius + dblPlugout. The inner outline starts
            ' and ends at X = 0, so each one closes on its own start point.
            objTrack.SetStartPoint((dblDiam / 2) + dblPlugout, 0)
            objTrack.AddLineTo((dblDiam / 2) + m_c, 0)
            ' Every Y value is multiplied by iDirection, so a negative iDirection mirrors the
            ' whole outline across the X axis.
            objTrack.AddLineTo((dblDiam / 2) + m_c - dblT1Delta, -(m_t1 * iDirection))
            objTrack.AddLineTo((dblDiam / 2) - m_t, -(m_t1 * iDirection))
            objTrack.AddLineTo((dblDiam / 2) - m_t, (m_t1 + m_b - dblTDelta) * iDirection)
            objTrack.AddLineTo((dblDiam / 2), (m_t1 + m_b) * iDirection)
            objTrack.AddLineTo((dblDiam / 2) + dblPlugout, (m_b + m_t1) * iDirection)
            objTrack.AddLineTo((dblDiam / 2) + dblPlugout, 0)
            ' AddFilletAt rounds vertices by position. Inserting or removing an AddLineTo ahead of
            ' these calls moves the fillets onto different corners.
            objTrack.AddFilletAt(4, m_r)
            objTrack.AddFilletAt(6, m_r)
        Else
            objTrack.SetStartPoint(0, 0)
            objTrack.AddLineTo((dblDiam / 2) - m_c, 0)
            objTrack.AddLineTo((dblDiam / 2) - m_c + dblT1Delta, -(m_t1 * iDirection))
            objTrack.AddLineTo((dblDiam / 2) + m_t, -(m_t1 * iDirection))
            objTrack.AddLineTo((dblDiam / 2) + m_t, (m_t1 + m_b - dblTDelta) * iDirection)
            objTrack.AddLineTo((dblDiam / 2), (m_t1 + m_b) * iDirection)
            objTrack.AddLineTo(0, (m_b + m_t1) * iDirection)
            objTrack.AddLineTo(0, 0)
            objTrack.AddFilletAt(4, m_r)
            objTrack.AddFilletAt(6, m_r)
        End If

        objLine = objHole.Components(eyeShapeOperation).Item(1)
        ' A full end type together with subtract makes the profile remove material from the part
        ' instead of adding to it.
        objLine.Variable(eyeOpEndType).Value = eyeOpEndFull
        objLine.Variable(eyeOpOperation).value = eyeOpSubtract


        ' Update rebuilds the shape from the new profile before ResetSizeBox runs, so the size box
        ' is fitted to the finished geometry.
        objHole.Update()
        objHole.ResetSizeBox()
        ' The COM references taken above are released explicitly and are not left for the garbage
        ' collector.
        If Marshal.IsComObject(objTrack) Then
            Marshal.ReleaseComObject(objTrack)
        End If
        If Marshal.IsComObject(objSolid) Then
            Marshal.ReleaseComObject(objSolid)
        End If
        If Marshal.IsComObject(objProfile) Then
            Marshal.ReleaseComObject(objProfile)
        End If
        If Marshal.IsComObject(objLine) Then
            Marshal.ReleaseComObject(objLine)
        End If


        CreateFormaF = True

    End Function
    Private Function CreateFormaG(ByVal objHole As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean

        Dim objSolid As Object
        Dim objProfile As Object
        Dim objTrack As Object
        Dim objLine As Object
        Dim i As Integer

        Dim dblLPoint As Double, dblTDelta As Double, dblT1Delta As Double, collbuf As Collar_Data
        Dim arrCollar As Collar_Data()

        Dim dblPlugout As Double

        dblPlugout = m_b * 3
        dblPlugout = 6
        InitializeSizebox(objHole, (dblDiam / 2) + dblPlugout, (dblDiam / 2) + dblPlugout, m_b)

        m_strCallout = m_strStandard & " " & m_strGrooveLabel & m_r & "x" & m_t
        objHole.Name = "Groove " & m_strCallout
        objSolid = objHole.Components(eyeShapeSolid).Item(1)

        objProfile = objSolid.Profile
        If objProfile.Components(eyeShapeLineString).Count > 0 Then
            For i = 1 To objProfile.Components(eyeShapeLineString).Count
                objTrack = objProfile.Components(eyeShapeLineString).Item(1)
                objProfile.Components(eyeShapeLineString).Remove(objTrack)
            Next
        End If
        SetShapePosition(objProfile, 0, 0, 0)
        ' Both slopes here use 17.5°, where tan ≈ 0.3153. With m_t = 0.5 this gives dblTDelta ≈
        ' 1.586.
        dblTDelta = m_t / Tan(17.5 * (PI / 180))
        dblT1Delta = m_t1 / Tan(17.5 * (PI / 180))
        objTrack = objProfile.Components(eyeShapeLineString).Add

        If Not m_bInner Then
            objTrack.SetStartPoint((dblDiam / 2) + dblPlugout, 0)
            objTrack.AddLineTo((dblDiam / 2) + m_c - m_t, 0)
            objTrack.AddLineTo((dblDiam / 2) + m_c - m_t - dblT1Delta, -(m_t1 * iDirection))
            ' The arc's third argument is the value from calcEllipticalRatioUsingRadius scaled by
            ' iDirection. That value is computed from the arc's own start point, its end point and
            ' m_r, so it has to be recomputed whenever either endpoint changes.
            dblLPoint = calcEllipticalRatioUsingRadius((dblDiam / 2) + m_c - m_t - dblT1Delta, -(m_t1 * iDirection), (dblDiam / 2) - m_t, (m_b - dblTDelta) * iDirection, m_r)
            objTrack.AddArcTo((dblDiam / 2) - m_t, (m_b - dblTDelta) * iDirection, dblLPoint * iDirection)
            objTrack.AddLineTo((dblDiam / 2), m_b * iDirection)
            ' The outline rises to a height of m_b * 3 and closes through a straight wall at X =
            ' radius, instead of the fillet corners used in CreateFormaF.
            objTrack.AddLineTo((dblDiam / 2), (m_b * 3) * iDirection)
            objTrack.AddLineTo((dblDiam / 2) + dblPlugout, (m_b * 3) * iDirection)
            objTrack.AddLineTo((dblDiam / 2) + dblPlugout, 0)
        Else
            objTrack.SetStartPoint(0, 0)
            objTrack.AddLineTo((dblDiam / 2) - (m_c - m_t), 0)
            objTrack.AddLineTo((dblDiam / 2) - (m_c - m_t) + dblT1Delta, (m_t1) * iDirection)
            dblLPoint = calcEllipticalRatioUsingRadius((dblDiam / 2) - (m_c - m_t) + dblT1Delta, (m_t1) * iDirection, (dblDiam / 2) + m_t, (m_b - dblTDelta) * iDirection, m_r)
            objTrack.AddArcTo((dblDiam / 2) + m_t, (m_b - dblTDelta) * iDirection, dblLPoint * iDirection)
            objTrack.AddLineTo((dblDiam / 2), (m_b) * iDirection)
            objTrack.AddLineTo((dblDiam / 2), (m_b * 3) * iDirection)
            objTrack.AddLineTo(0, (m_b * 3) * iDirection)
            objTrack.AddLineTo(0, 0)
        End If

        objLine = objHole.Components(eyeShapeOperation).Item(1)
        objLine.Variable(eyeOpEndType).Value = eyeOpEndFull
        objLine.Variable(eyeOpOperation).value = eyeOpSubtract

        objHole.Update()
        objHole.ResetSizeBox()

        CreateFormaG = True

    End Function
End Class
