Option Strict Off
Option Explicit On

Imports IronCADCOMInterop
Imports ICAOCommon

Partial Public Class PShape

    ''' <summary>
    ''' Reads back what SetData wrote on m_objIShape (and SetRunOutData on its run-out shape).
    ''' False when the shape carries no boss-thread data.
    ''' </summary>
    Private Function GetData() As Boolean
        GetData = False
        If m_objIShape Is Nothing Then Exit Function
        If IsBossThreadIShape(m_objIShape) = False Then Exit Function

        If m_objPartSelected Is Nothing Then m_objPartSelected = New SceneUtils().GetShapeParent(m_objIShape)
        If m_objPage Is Nothing Then m_objPage = m_objIShape.Page
        ' As the drops: an inch page makes the boss English (threads per inch).
        Dim pgUnit As UnitUtils.ICUnit = New UnitUtils().GetPageLengthUnits(m_objPage)
        If pgUnit = UnitUtils.ICUnit.icFTin16s Or pgUnit = UnitUtils.ICUnit.icInches Or pgUnit = UnitUtils.ICUnit.icInches32s Then m_bIsEnglisUnit = True

        Dim objData As Object = m_objIShape.Components(EyeShapeComponentTypes.eyeData).Item(1)
        m_bCallout = (CInt(objData.Variable(eyeDataVariable_Callout, 6).Value) = ICAOCommon.DisplayMode.eyeDM_Call_UserString)
        m_strCallout = CStr(objData.Variable(eyeDataVariable_String, 6).Value)
        m_bIsImperial = (CInt(objData.Variable(eyeDataVariable_Long, 2).Value) <> 0)
        m_iUnitLenght = CInt(objData.Variable(eyeDataVariable_Long, 3).Value)
        m_strThreadLabel = CStr(objData.Variable(eyeDataVariable_String, 7).Value)
        m_dblD = CDbl(objData.Variable(eyeDataVariable_Double, 10).Value)
        m_iThreadType = CInt(objData.Variable(eyeDataVariable_Double, 11).Value)
        m_strThreadDiam = CStr(objData.Variable(eyeDataVariable_String, 11).Value)
        m_dblP = CDbl(objData.Variable(eyeDataVariable_Double, 12).Value)
        m_intSm = CInt(objData.Variable(eyeDataVariable_Double, 13).Value)
        m_bPInCallout = (CInt(objData.Variable(eyeDataVariable_Long, 15).Value) <> 0)
        m_bHInCallout = (CInt(objData.Variable(eyeDataVariable_Long, 16).Value) <> 0)
        m_bUserPitch = (CInt(objData.Variable(eyeDataVariable_Long, 17).Value) <> 0)
        m_iThreadMode = CInt(objData.Variable(eyeDataVariable_Long, 18).Value)
        iBossThreadType = CInt(objData.Variable(eyeDataVariable_Long, 21).Value)
        dblDiamCyl = CDbl(objData.Variable(eyeDataVariable_Double, 22).Value)
        dblLenCyl = CDbl(objData.Variable(eyeDataVariable_Double, 23).Value)
        dblDiamRout = CDbl(objData.Variable(eyeDataVariable_Double, 24).Value)
        dblLenROut = CDbl(objData.Variable(eyeDataVariable_Double, 25).Value)
        m_dblL = CDbl(objData.Variable(eyeDataVariable_Double, 26).Value)

        ' The run-out shape is found again by the systemid kept in slot 20.
        m_objRunOutIShape = Nothing
        Dim iRunOutID As Integer = CInt(objData.Variable(eyeDataVariable_Double, 20).Value)
        If iRunOutID <> 0 AndAlso m_objPartSelected IsNot Nothing Then m_objRunOutIShape = getRunOutShape(iRunOutID)
        m_bCreateRunOut = (m_objRunOutIShape IsNot Nothing)
        If m_bCreateRunOut Then
            Dim objRunOutData As Object = m_objRunOutIShape.Components(EyeShapeComponentTypes.eyeData).Item(1)
            m_dDiamRunOut = CDbl(objRunOutData.Variable(eyeDataVariable_Double, 10).Value)
            m_dLenRunOut = CDbl(objRunOutData.Variable(eyeDataVariable_Double, 11).Value)
            m_dR = CDbl(objRunOutData.Variable(eyeDataVariable_Double, 12).Value)
        End If

        ' Centre and direction of the boss come from the placement of the first shape built:
        ' the run-out when there is one, else the boss. The direction is +Z turned like the shape.
        Dim objBase As Object = If(m_bCreateRunOut, m_objRunOutIShape, m_objIShape)
        Dim dRotX As Double, dRotY As Double, dRotZ As Double, dRotA As Double
        Utils.GetShapePosition(objBase, m_dCenterX, m_dCenterY, m_dCenterZ)
        Utils.GetShapeRotation(objBase, dRotX, dRotY, dRotZ, dRotA)
        Dim vDir As New ICVector4d
        vDir.SetPosition(0, 0, 1)
        If dRotA <> 0 And (dRotX <> 0 Or dRotY <> 0 Or dRotZ <> 0) Then
            Dim vAxis As New ICVector4d
            vAxis.SetPosition(dRotX, dRotY, dRotZ)
            vDir.RotateAboutArbitraryAxis(vAxis, dRotA)
        End If
        m_dDirX = vDir.X
        m_dDirY = vDir.Y
        m_dDirZ = vDir.Z

        GetData = True
    End Function

    ''' <summary>
    ''' Marks the run-out shape as this add-in's run-out and keeps its sizes.
    ''' </summary>
    Private Sub SetRunOutData()
        Dim objData As Object
        If m_objRunOutIShape.Components(EyeShapeComponentTypes.eyeData).Count = 0 Then
            objData = m_objRunOutIShape.Components(EyeShapeComponentTypes.eyeData).Add
        Else
            objData = m_objRunOutIShape.Components(EyeShapeComponentTypes.eyeData).Item(1)
        End If
        objData.Variable(eyeDataVariable_Application, 0).Value = "IronPRO"
        objData.Variable(eyeDataVariable_Application, 1).Value = "RunOut"
        objData.Variable(eyeDataVariable_Double, 10).Value = m_dDiamRunOut
        objData.Variable(eyeDataVariable_Double, 11).Value = m_dLenRunOut
        objData.Variable(eyeDataVariable_Double, 12).Value = m_dR
    End Sub

    ''' <summary>True when the shape's data component is tagged "IronPRO" / "BossThread".</summary>
    Private Function IsBossThreadIShape(ByVal objShape As Object) As Boolean
        Return IsTaggedIShape(objShape, "BossThread")
    End Function

    ''' <summary>True when the shape's data component is tagged "IronPRO" / "RunOut".</summary>
    Private Function IsRunOutIShape(ByVal objShape As Object) As Boolean
        Return IsTaggedIShape(objShape, "RunOut")
    End Function

    Private Function IsTaggedIShape(ByVal objShape As Object, ByVal strTag As String) As Boolean
        If objShape Is Nothing Then Return False
        If objShape.Components(EyeShapeComponentTypes.eyeData).Count = 0 Then Return False
        Dim objData As Object = objShape.Components(EyeShapeComponentTypes.eyeData).Item(1)
        Return CStr(objData.Variable(eyeDataVariable_Application, 0).Value) = "IronPRO" AndAlso CStr(objData.Variable(eyeDataVariable_Application, 1).Value) = strTag
    End Function

End Class
