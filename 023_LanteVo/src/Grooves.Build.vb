Imports IronCADCOMInterop

' The members of Grooves that the dialog, the probes and the host's Update call: create and
' rebuild the groove, the counterpart chamfer, the probe cylinder, and the groove's data kept on
' its shape.
Partial Public Class Grooves
    Inherits ICAOCommon.IC2DProjectedThreads

    ''' <summary>
    ''' Apply/OK on a new groove: adds the groove shape to the part at the selected edge, aligned
    ''' with the edge's axis, builds it with the dialog's values, binds it to this class (double-click
    ''' and Update) and keeps its data on it.
    ''' </summary>
    Public Sub CreateGrooves()
        Dim objComp As Object
        Dim NI As NormativeData

        NI = getNormaInfo(m_lStandardID)
        If NI IsNot Nothing Then m_strStandard = NI.Name

        objComp = m_objTShapeToDrill.InstanceShape.Components(CType(23, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)
        m_objGrooveShape = objComp.Shapes(CType(6, IronCADCOMInterop.EyeShapeTypes)).Add
        SetShapeRotation(m_objGrooveShape, 0, 0, 0, 0)
        SetShapePosition(m_objGrooveShape, m_cSelEdge.PointX, m_cSelEdge.PointY, m_cSelEdge.PointZ)
        SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
        SetShapeRotation(m_objGrooveShape, m_drX, m_drY, m_drZ, m_drAngle)

        BuildGroove(m_objGrooveShape)
        m_lIDAssCylinder = GetIDAssociatedCylinder(m_objGrooveShape)

        SetGrooveBehavior(m_objGrooveShape)
        SetGrooveData(m_objGrooveShape)
    End Sub

    ''' <summary>Apply/OK on an existing groove: rebuilds it with the dialog's values.</summary>
    Public Sub UpdateGroves()
        Dim NI As NormativeData

        NI = getNormaInfo(m_lStandardID)
        If NI IsNot Nothing Then m_strStandard = NI.Name

        SetShapeAnchorPosition(m_objGrooveShape, 0, 0, 0)
        BuildGroove(m_objGrooveShape)
        SetGrooveData(m_objGrooveShape)
    End Sub

    ''' <summary>The chamfer on a counterpart, else the groove of the current form (1 E .. 5 A/B).</summary>
    Private Sub BuildGroove(ByVal objShape As Object)
        If m_bOnCounterPart Then
            CreateChamfer(objShape, m_D, m_iDirection)
        Else
            Select Case m_iGrooveType
                Case 1
                    CreateFormaE(objShape, m_D, m_iDirection)
                Case 2
                    CreateFormaF(objShape, m_D, m_iDirection)
                Case 3
                    CreateFormaG(objShape, m_D, m_iDirection)
                Case 4
                    CreateFormaH(objShape, m_D, m_iDirection)
                Case 5
                    CreateFormaAB(objShape, m_D, m_iDirection)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The counterpart chamfer: a 45° cut of leg m_a at the edge of diameter dblDiam, on the side
    ''' away from iDirection (the part's material); outward into a bore for an inner edge.
    ''' </summary>
    Private Function CreateChamfer(ByVal objShape As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean
        Dim objProf As Object
        Dim objTrack As Object
        Dim objSolid As Object
        Dim i As Integer
        Dim dblEdge As Double = dblDiam / 2

        InitializeSizebox(objShape, dblDiam + 2 * m_a, dblDiam + 2 * m_a, -m_a * iDirection)

        m_strCallout = m_strStandard & " " & m_strGrooveLabel & " " & m_a & "x45°"
        objShape.Name = "Groove " & m_strCallout

        objProf = objShape.Components(EyeShapeComponentTypes.eyeShapeSolid).Item(1).Profile
        If objProf.Components(EyeShapeComponentTypes.eyeShapeLineString).Count > 0 Then
            For i = 1 To objProf.Components(EyeShapeComponentTypes.eyeShapeLineString).Count
                objTrack = objProf.Components(EyeShapeComponentTypes.eyeShapeLineString).Item(1)
                objProf.Components(EyeShapeComponentTypes.eyeShapeLineString).Remove(objTrack)
            Next
        End If
        SetShapePosition(objProf, 0, 0, 0)

        objTrack = objProf.Components(EyeShapeComponentTypes.eyeShapeLineString).Add
        If Not m_bInner Then
            objTrack.SetStartPoint(dblEdge - m_a, 0)
        Else
            objTrack.SetStartPoint(dblEdge + m_a, 0)
        End If
        objTrack.AddLineTo(dblEdge, 0)
        objTrack.AddLineTo(dblEdge, -m_a * iDirection)
        If Not m_bInner Then
            objTrack.AddLineTo(dblEdge - m_a, 0)
        Else
            objTrack.AddLineTo(dblEdge + m_a, 0)
        End If

        objSolid = objShape.Components(EyeShapeComponentTypes.eyeShapeOperation).Item(1)
        objSolid.Variable(EyeSolidComponentVariables.eyeOpOperation).Value = EyeShapeOperationTypes.eyeOpSubtract

        objShape.Update()
        objShape.ResetSizeBox()
        Return True
    End Function

    ''' <summary>
    ''' The probe: a ring 6 wide around diameter dblDiam, 2 long from the edge towards iDirection
    ''' (+1 or -1), named TMP_Cylinder so GetIDAssociatedCylinder passes it by. It meets what lies
    ''' beyond the diameter: a shoulder beside a shaft, the wall around a bore, nothing at a shaft's
    ''' free end (the counterpart).
    ''' </summary>
    Private Function CreateTmpShape(ByVal objShape As Object, ByVal dblDiam As Double, ByVal iDirection As Integer) As Boolean
        Dim objProf As Object
        Dim objTrack As Object
        Dim i As Integer

        objShape.Name = "TMP_Cylinder"
        InitializeSizebox(objShape, dblDiam + 12, dblDiam + 12, 2 * iDirection)

        objProf = objShape.Components(EyeShapeComponentTypes.eyeShapeSolid).Item(1).Profile
        If objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Count > 0 Then
            For i = 1 To objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Count
                objTrack = objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Item(1)
                objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Remove(objTrack)
            Next
        End If
        objTrack = objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Add
        objTrack.SetStartPoint(0, 0)
        objTrack.AddEllipse(0, 0, dblDiam / 2 + 6)
        objTrack = objProf.Components(EyeShapeComponentTypes.EyeComponentCurve).Add
        objTrack.SetStartPoint(0, 0)
        objTrack.AddEllipse(0, 0, dblDiam / 2)

        objShape.Update()
        Return True
    End Function

    ''' <summary>Binds the groove to this class: the host calls its DblClick and Update.</summary>
    Private Sub SetGrooveBehavior(ByVal objShape As Object)
        Dim objAddOn As Object
        If objShape.Components(EyeShapeComponentTypes.EyeAddOn).Count = 0 Then
            objAddOn = objShape.Components(EyeShapeComponentTypes.EyeAddOn).Add
        Else
            objAddOn = objShape.Components(EyeShapeComponentTypes.EyeAddOn).Item(1)
        End If
        objAddOn.Variable(eyeAddOn_guid).Value = CLASS_ID
    End Sub

    ''' <summary>Writes the groove's values into the data component of its shape.</summary>
    Private Sub SetGrooveData(ByVal objShape As Object)
        Dim objData As Object
        If objShape.Components(EyeShapeComponentTypes.eyeData).Count = 0 Then
            objData = objShape.Components(EyeShapeComponentTypes.eyeData).Add
        Else
            objData = objShape.Components(EyeShapeComponentTypes.eyeData).Item(1)
        End If

        objData.Variable(eyeDataVariable_Application, 0).Value = "IronPRO"
        objData.Variable(eyeDataVariable_Application, 1).Value = "Grooves"
        objData.Variable(eyeDataVariable_String, 6).Value = m_strCallout
        objData.Variable(eyeDataVariable_String, 7).Value = m_strGrooveLabel
        objData.Variable(eyeDataVariable_String, 8).Value = m_strStandard
        objData.Variable(eyeDataVariable_Long, 2).Value = m_lStandardID
        objData.Variable(eyeDataVariable_Long, 3).Value = m_iGrooveType
        objData.Variable(eyeDataVariable_Long, 4).Value = m_iDirection
        objData.Variable(eyeDataVariable_Long, 5).Value = CInt(m_bInner)
        objData.Variable(eyeDataVariable_Long, 6).Value = CInt(m_bOnCounterPart)
        objData.Variable(eyeDataVariable_Long, 9).Value = CLng(Val(m_lIDAssCylinder))
        objData.Variable(eyeDataVariable_Double, 10).Value = m_D
        objData.Variable(eyeDataVariable_Double, 11).Value = m_r
        objData.Variable(eyeDataVariable_Double, 12).Value = m_t
        objData.Variable(eyeDataVariable_Double, 13).Value = m_b
        objData.Variable(eyeDataVariable_Double, 14).Value = m_c
        objData.Variable(eyeDataVariable_Double, 15).Value = m_t1
        objData.Variable(eyeDataVariable_Double, 16).Value = m_a
        objData.Variable(eyeDataVariable_Double, 17).Value = m_Pitch
    End Sub

    ''' <summary>
    ''' Reads back what SetGrooveData wrote; False (nothing read) when the shape carries no groove
    ''' data.
    ''' </summary>
    Private Function GetGrooveData(ByVal objShape As Object) As Boolean
        If objShape Is Nothing Then Return False
        If objShape.Components(EyeShapeComponentTypes.eyeData).Count = 0 Then Return False
        Dim objData As Object = objShape.Components(EyeShapeComponentTypes.eyeData).Item(1)
        If CStr(objData.Variable(eyeDataVariable_Application, 1).Value) <> "Grooves" Then Return False

        m_strCallout = CStr(objData.Variable(eyeDataVariable_String, 6).Value)
        m_strGrooveLabel = CStr(objData.Variable(eyeDataVariable_String, 7).Value)
        m_strStandard = CStr(objData.Variable(eyeDataVariable_String, 8).Value)
        m_lStandardID = CInt(objData.Variable(eyeDataVariable_Long, 2).Value)
        m_iGrooveType = CInt(objData.Variable(eyeDataVariable_Long, 3).Value)
        m_iDirection = CInt(objData.Variable(eyeDataVariable_Long, 4).Value)
        m_bInner = (CInt(objData.Variable(eyeDataVariable_Long, 5).Value) <> 0)
        m_bOnCounterPart = (CInt(objData.Variable(eyeDataVariable_Long, 6).Value) <> 0)
        m_lIDAssCylinder = CInt(objData.Variable(eyeDataVariable_Long, 9).Value)
        m_D = CDbl(objData.Variable(eyeDataVariable_Double, 10).Value)
        m_r = CDbl(objData.Variable(eyeDataVariable_Double, 11).Value)
        m_t = CDbl(objData.Variable(eyeDataVariable_Double, 12).Value)
        m_b = CDbl(objData.Variable(eyeDataVariable_Double, 13).Value)
        m_c = CDbl(objData.Variable(eyeDataVariable_Double, 14).Value)
        m_t1 = CDbl(objData.Variable(eyeDataVariable_Double, 15).Value)
        m_a = CDbl(objData.Variable(eyeDataVariable_Double, 16).Value)
        m_Pitch = CDbl(objData.Variable(eyeDataVariable_Double, 17).Value)
        Return True
    End Function

End Class
