' Sets the anchor of a screw part, and of up to two washers under its head, according to whether
' the screw is recessed in a drilled hole. SetAnchorPosition decides this from the drill flag, the
' hole start type and the screw type. It records the result in number variable 13 of the part's
' variable component and calls SetWasherAnchor in the matching mode. Both methods share
' m_dblDepthHole and replace a zero value with m_dblK, so the first recessed call can change that
' field. The recessed offset is undone only while variable 13 is still 1, so repeated non-recessed
' calls leave the anchors alone.
Option Strict Off
Option Explicit On

Imports IronCADCOMInterop

Partial Public Class Screw
	Inherits ICAOCommon.IC2DProjectedThreads
	
	
	''' <summary>
	''' Only a drilled hole with start type 2 and one of the six listed head types counts as
	''' recessed. Every other combination goes to the same reset step.
	''' </summary>
	Private Sub SetAnchorPosition(ByVal objShapePart As Object, ByVal bDrill As Boolean, ByVal iHoleStartType As Integer)
		
        Dim objComponent As Object = objShapePart.Components(EyeShapeComponentTypes.triVariable).Item(1)

        ' Number variable 2 is the type that both washer helpers take to find the washers under
        ' the head.
        Dim lType As Long = objComponent.Variable(EyeVariableComponentVariables.triNumber, 2).Value

        ' This thickness is used only in the reset branches, where the anchor moves down by it: a
        ' value of 3.6 gives z = -3.6.
        Dim headHeight As Double = Utils.GetThicknessOfWashersUnderHead(objShapePart, lType)
		
		If bDrill Then
			If iHoleStartType = 2 Then
				If m_iScrewType = ScrewTypes.VT_CILINDRICA_ESAGONOINCASSATO Or m_iScrewType = ScrewTypes.VT_BOTTONE_ESAGONOINCASSATO Or m_iScrewType = ScrewTypes.VT_CILINDRICA_INTAGLIO Or m_iScrewType = ScrewTypes.VT_CILINDRICA_CALOTTA_CROCEPZ Or m_iScrewType = ScrewTypes.VT_CILINDRICA_CALOTTA_CROCEPH Or m_iScrewType = ScrewTypes.VT_TORX_EXTERNAL Then ' VITE DA INCASSARE
					If m_dblDepthHole = 0 Then
						m_dblDepthHole = m_dblK
					End If
                    ' Setting the flag to 1 lets a later call know the anchor was moved. The
                    ' anchor then sits at the hole depth, so a zero depth with m_dblK of 4 gives z
                    ' = 4.
                    objComponent.Variable(EyeVariableComponentVariables.triNumber, 13).Value = 1
                    Utils.SetShapeAnchorPosition(objShapePart, 0, 0, m_dblDepthHole)
                    SetWasherAnchor(objShapePart, True)
                Else
                    ' The reset runs only while the flag is 1, so the -headHeight offset is not
                    ' applied again on every call.
                    If objComponent.Variable(EyeVariableComponentVariables.triNumber, 13).Value = 1 Then
                        objComponent.Variable(EyeVariableComponentVariables.triNumber, 13).Value = 0
                        Utils.SetShapeAnchorPosition(objShapePart, 0, 0, -headHeight)
                        SetWasherAnchor(objShapePart, False)
                    End If
                End If
            Else
                If objComponent.Variable(EyeVariableComponentVariables.triNumber, 13).Value = 1 Then
                    objComponent.Variable(EyeVariableComponentVariables.triNumber, 13).Value = 0
                    Utils.SetShapeAnchorPosition(objShapePart, 0, 0, -headHeight)
                    SetWasherAnchor(objShapePart, False)
                End If
            End If
        Else
            If objComponent.Variable(EyeVariableComponentVariables.triNumber, 13).Value = 1 Then
                objComponent.Variable(EyeVariableComponentVariables.triNumber, 13).Value = 0
                Utils.SetShapeAnchorPosition(objShapePart, 0, 0, -headHeight)
                SetWasherAnchor(objShapePart, False)
            End If
        End If
		
	End Sub
	
	''' <summary>
	''' bIncassato chooses between stacking the washers on the hole depth and returning them to the
	''' origin. When GetWasherUnderHead returns Nothing, no anchor is changed.
	''' </summary>
	Private Sub SetWasherAnchor(ByVal objShapePart As Object, ByVal bIncassato As Boolean)
		
        Dim objComponent As Object = objShapePart.Components(EyeShapeComponentTypes.triVariable).Item(1)

        Dim lType As Long = objComponent.Variable(EyeVariableComponentVariables.triNumber, 2).Value

        Dim objShape As Object() = Utils.GetWasherUnderHead(objShapePart, lType)
		
		If Not objShape Is Nothing Then
			Dim objShape1 As Object = Nothing
			Dim objShape2 As Object = Nothing
			Dim dblSpessore_1 As Double = 0
			Dim dblSpessore_2 As Double = 0
			If bIncassato Then
				If m_dblDepthHole = 0 Then
					m_dblDepthHole = m_dblK
				End If
				If objShape.Length > 0 Then
					objShape1 = objShape(0)
					'UPGRADE_WARNING: Couldn't resolve default property of object objShape1. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Dim objSketch As Object = objShape1.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1)
					' A washer's thickness is read as the height of the size box on the first
					' shape in its history.
					Dim objSizeBox As Object = objSketch.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
					'UPGRADE_WARNING: Couldn't resolve default property of object objSizeBox.Variable. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					dblSpessore_1 = objSizeBox.Variable(EyeSizeboxComponentVariables.triHeight).Value
				End If
				If objShape.Length > 1 Then
					objShape2 = objShape(1)
					'UPGRADE_WARNING: Couldn't resolve default property of object objShape2. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					Dim objSketch As Object = objShape2.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes.Item(1)
					Dim objSizeBox As Object = objSketch.Components(EyeShapeComponentTypes.triSizeBox).Item(1)
					'UPGRADE_WARNING: Couldn't resolve default property of object objSizeBox.Variable. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					dblSpessore_2 = objSizeBox.Variable(EyeSizeboxComponentVariables.triHeight).Value
				End If
				' Both washers get the same z, the depth plus both thicknesses: a depth of 5 with
				' washers of 1.6 and 2 puts each anchor at 8.6. Array entries after the second are
				' ignored.
				If Not objShape2 Is Nothing Then
					Utils.SetShapeAnchorPosition(objShape2, 0, 0, m_dblDepthHole + dblSpessore_1 + dblSpessore_2)
				End If
				If Not objShape1 Is Nothing Then
					Utils.SetShapeAnchorPosition(objShape1, 0, 0, m_dblDepthHole + dblSpessore_1 + dblSpessore_2)
				End If
			Else
				' In the non-recessed case the first two washers are anchored at z = 0, and an
				' empty array changes nothing.
				If objShape.Length > 0 Then
					objShape1 = objShape(0)
					Utils.SetShapeAnchorPosition(objShape1, 0, 0, 0)
				End If
				If objShape.Length > 1 Then
					objShape2 = objShape(1)
					Utils.SetShapeAnchorPosition(objShape2, 0, 0, 0)
				End If
			End If
			
		End If
	End Sub
End Class
