Imports ICAOCommon
Imports IronCADCOMInterop

''' <summary>
''' The steel profiles' own part of UTILS (called as UTILS or Utils; linked also by 014, 016 and 028;
''' the rest is the bearings' Utils.vb of 017, linked): the library and material folders those of 005, the anchor reading that of 004,
''' and the steel-specific ones (connector lookup, update events, cut-angle titles). Shapes are
''' late-bound objects, and the first component of each type is used.
''' </summary>
Partial Module UTILS
    Public Function CalcPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double
        Dim dblXDiff As Double
        Dim dblYDiff As Double
        Dim dblZDiff As Double
        Dim dblDistance As Double

        dblXDiff = dblX1 - dblX2
        dblYDiff = dblY1 - dblY2
        dblZDiff = dblZ1 - dblZ2

        dblDistance = System.Math.Sqrt((dblXDiff ^ 2) + (dblYDiff ^ 2) + (dblZDiff ^ 2))

        Return dblDistance
    End Function

    ''' <summary>
    ''' A steel profile of this add-in is a part whose first variable component holds "IronPRO" in
    ''' string slot 0 and "CustomSteel" in slot 1 (SelreZo.SetData).
    ''' </summary>
    Public Function isAnIronPROSteel(ByVal objShape As Object) As Boolean
        Dim bRes As Boolean = False
        Try
            If objShape.Type = EyeShapeTypes.eyeShapePart Then
                If objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
                    Dim objVar As Object = objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Item(1)
                    If objVar.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 1).Value = "CustomSteel" Then bRes = True
                End If
            End If
        Catch ex As Exception
        End Try
        Return bRes
    End Function

    ''' <summary>Index (from 0) of the element's connector with that name, or -1.</summary>
    Public Function GetConnectorIndexByName(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal strName As String) As Integer
        Try
            Dim cConnMgr As interop.ICApiIronCAD.IZConnectorMgr = cIZElement
            For i As Integer = 0 To cConnMgr.GetConnectorsCount - 1
                If cConnMgr.GetConnectorNameByIndex(i) = strName Then Return i
            Next
        Catch ex As Exception
        End Try
        Return -1
    End Function

    ''' <summary>Locks the position and rotation variables of the shape's anchor-and-position component.</summary>
    Public Sub SetLockPosition(ByVal shape As Object)
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Lock = True
        End With
    End Sub

    Public Sub SetShapeAnchorPositionX(ByVal shape As Object, ByVal X As Double)
        shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1).Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value = X
    End Sub

    Public Sub SetShapeAnchorPositionY(ByVal shape As Object, ByVal Y As Double)
        shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1).Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value = Y
    End Sub

    Public Sub SetShapeAnchorPositionZ(ByVal shape As Object, ByVal Z As Double)
        shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1).Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value = Z
    End Sub

    ''' <summary>The host's post-update callback stays off while the shape updates itself.</summary>
    Public Sub DisableUpdateEvent(ByVal objShape As Object)
        SetPostUpdateAction(objShape, EyeEventActions.eyeEventActionDoNothing)
    End Sub

    Public Sub EnableUpdateEvent(ByVal objShape As Object)
        SetPostUpdateAction(objShape, EyeEventActions.eyeUseDelegate)
    End Sub

    Private Sub SetPostUpdateAction(ByVal objShape As Object, ByVal iAction As EyeEventActions)
        If objShape.Components(EyeShapeComponentTypes.eBehavior).Count > 0 Then
            objShape.Components(EyeShapeComponentTypes.eBehavior).Item(1).Variable(EyeBehaviorComponentVariables.eyePostUpdateAction).Value = iAction
        End If
    End Sub

    ' Titles of the end-cut custom properties.
    Public Function GetStartCutAngleName() As String
        Return "Start cut angle"
    End Function

    Public Function GetEndCutAngleName() As String
        Return "End cut angle"
    End Function

    Public Function GetStartOrientationCutAngleName() As String
        Return "Start cut orientation"
    End Function

    Public Function GetEndOrientationCutAngleName() As String
        Return "End cut orientation"
    End Function
End Module
