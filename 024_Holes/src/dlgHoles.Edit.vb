' Fills the hole-editing dialog from an existing hole shape and lets the user browse the part's
' holes and save, apply or delete named hole settings. The tree is built from the shapes of the
' part's first child component, and m_HoleArrList is filled in the same order. Selecting a node
' looks up the shape by the node's position, stores it in m_objShapeHole and calls the init
' routine for its hole type. Each init routine reads the shape into a hole-data object and copies
' the values into the controls, keeping m_bDontUpdateHole True for the whole time. Settings are
' stored and listed through DataUtils, keyed by the ComboUOM index.
Imports IronCADCOMInterop
Imports Infragistics.Win.UltraWinTree

Partial Public Class dlgHoles
	Inherits System.Windows.Forms.Form

#Region "Edit Hole - CBore"
	''' <summary>
	''' Copies counterbore data from m_objShapeHole into the form. When GetHoleInformationsByShape
	''' returns False, no control is touched and only the flag is raised and lowered. Threaded holes
	''' fill the thread tab with code, thread depth, callouts and pitch. Plain holes fill the
	''' diameter, tolerance and colour instead. The counter, taper, depth and bottom fields are
	''' shared by both cases.
	''' </summary>
	Private Sub initEditHoleCBore()
		Dim shpData As New HoleCBore
		' Raised before any control changes and lowered only after the If block, so it is reset
		' whether or not the shape could be read.
		m_bDontUpdateHole = True

		If shpData.GetHoleInformationsByShape(m_objShapeHole) Then

			If shpData.IsImperial Then
				' ComboUOM index 1 is used for imperial holes and index 0 for metric ones; the
				' same index is passed to the settings and tolerance calls below.
				Me.ComboUOM.SelectedIndex = 1
			Else
				Me.ComboUOM.SelectedIndex = 0
			End If
			
			OptHoleCBore.Checked = True
			
			If shpData.isThread Then
				TabType.SelectedIndex = 1
				ToggleGas.Checked = shpData.isTypeGAS
				If ToggleGas.Checked Then
					' FindStringExact returns -1 when the stored code is not in the list; in that
					' case the gas combo keeps whatever it showed before.
					Dim val = comboGasDim.FindStringExact(shpData.Code)
					If (val >= 0) Then
						comboGasDim.SelectedIndex = val
					End If
				Else
					ComboSTDDim.Text = shpData.Code
				End If
	
				' TriState.False turns off digit grouping, and the comma swap forces a dot
				' separator. For example, 12.5 at precision 2 under a comma culture becomes
				' "12,50" and then "12.50".
				txtThreadDepth.Text = FormatNumber(shpData.ThreadDepth, m_iPrecision, , , TriState.False).Replace(",", ".")
				
				' Both unit branches below assign txtPitch again, so this value only stands until
				' then.
				txtPitch.Text = shpData.ThreadPitch.ToString.Replace(",", ".")
				txtCallout.Text = shpData.Callout
				' The callout toggle is only ever switched on here. An empty callout leaves it in
				' its current state.
				If shpData.Callout <> "" Then
					ToggleCallout.Checked = True
				End If
				
				ToggleCalloutTD.Checked = shpData.CalloutTD
				toggleCalloutP.Checked = shpData.CalloutP
				ToggleCalloutH.Checked = shpData.CalloutH
				ToggleCalloutD1.Checked = shpData.CalloutD1
				ToggleCalloutC.Checked = shpData.CalloutC
				
				If Not shpData.IsImperial Then
					If ToggleGas.Checked = False Then
						' The pitch combo gets index 0 when the stored pitch is at or below the
						' index-0 value for the nominal diameter, and index 1 otherwise. The comma
						' is swapped because Val stops at a comma: Val("1,5") gives 1, but
						' Val("1.5") gives 1.5. If that value is 1.5, a pitch of 1.25 selects 0
						' and a pitch of 1.75 selects 1.
						Dim sPASSO1 As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
						Dim sPASSO2 As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)
						If (shpData.ThreadPitch <= Val(sPASSO1.Replace(",", "."))) Then
							Me.ComboPitch.SelectedIndex = 0
						Else
							Me.ComboPitch.SelectedIndex = 1
						End If
					Else
						Dim sPASSO1 As String = DataUtils.getPassoFilettoGasValue(Me.comboGasDim.Text, 0)
						Dim sPASSO2 As String = DataUtils.getPassoFilettoGasValue(Me.comboGasDim.Text, 0)
						If (shpData.ThreadPitch <= Val(sPASSO1.Replace(",", "."))) Then
							Me.ComboPitch.SelectedIndex = 0
						Else
							Me.ComboPitch.SelectedIndex = 1
						End If
					End If
					txtPitch.Text = FormatNumber(shpData.ThreadPitch, 4)
				Else
					' In imperial units the pitch combo is refilled with the thread-per-inch
					' choices for the nominal diameter before the stored ThreadPerInch is searched
					' for. If it is not found, nothing is selected.
					DataUtils.populateComboTreadPerInches(ComboPitch, Conversion.Val(ComboSTDDim.Text.Replace(",", ".")))
					Dim val = Me.ComboPitch.FindStringExact(shpData.ThreadPerInch)
					If (val >= 0) Then
						Me.ComboPitch.SelectedIndex = val
					End If
					txtPitch.Text = shpData.ThreadPitch.ToString.Replace(",", ".")
				End If
			Else
				TabType.SelectedIndex = 0
				ToggleGas.Checked = shpData.isTypeGAS
				If ToggleGas.Checked Then
					Dim val = comboGasDim.FindStringExact(shpData.Code)
					If (val >= 0) Then
						comboGasDim.SelectedIndex = val
					End If
				Else
					' Plain holes put the numeric diameter in ComboSTDDim, while threaded holes
					' put the thread code there.
					ComboSTDDim.Text = shpData.Diameter.ToString.Replace(",", ".")
				End If

				If Me.ComboToll.Items.Count > 0 Then
					' TollID is used directly as the combo index. ToggleToll is only switched on,
					' and only when HToll is non-zero.
					Me.ComboToll.SelectedIndex = shpData.TollID
					If (Not (shpData.HToll = 0)) Then
						Me.ToggleToll.Checked = True
					End If
				End If
				Me.ToggleApplyColor.Checked = shpData.ApplyHoleColor
				If shpData.HoleColor <> "" Then
					' HoleColor is read as "A;R;G;B" with an optional fifth name part. For
					' example, "255;200;0;0;Red" gives FromArgb(255,200,0,0) and the text "Red".
					' Val turns a non-numeric part into 0.
					Dim AM_split() As String = Split(shpData.HoleColor, ";")
					Dim AM_A As Integer = Val(AM_split(0))
					Dim AM_R As Integer = Val(AM_split(1))
					Dim AM_G As Integer = Val(AM_split(2))
					Dim AM_B As Integer = Val(AM_split(3))
					ComboHoleColor.Color = Color.FromArgb(AM_A, AM_R, AM_G, AM_B)
					If AM_split.Length > 4 Then
						If Not (AM_split(4) = "") Then
							ComboHoleColor.Text = AM_split(4)
						End If
					End If
				End If
			End If
			
			ToggleThrough.Checked = shpData.isThrough
			Me.ComboCounterDiameter.Text = shpData.CounterDiameter.ToString.Replace(",", ".")
			Me.ComboCounterDepth.Text = shpData.CounterDepth.ToString.Replace(",", ".")
			Me.ComboTaperAngle.Text = shpData.TaperAngle.ToString.Replace(",", ".")
			' A taper angle of 0 leaves the taper toggle as it was; any other value switches it
			' on.
			If shpData.TaperAngle <> 0 Then ToggleApplyTaper.Checked = True
			ComboLength.Text = FormatNumber(shpData.Depth, m_iPrecision, , , TriState.False).Replace(",", ".")
			' A bottom angle of 0 is treated as a flat bottom, so the angle combo is disabled and
			' keeps its old text.
			If shpData.BottomAngle = 0 Then
				ToggleBottomFlat.Checked = True
				ComboBottomAngle.Enabled = False
			Else
				ComboBottomAngle.Text = shpData.BottomAngle
				ToggleBottomFlat.Checked = False
				ComboBottomAngle.Enabled = True
			End If
		End If
		shpData = Nothing
		m_bDontUpdateHole = False
	End Sub

#End Region

#Region "Edit Hole - CSink"
	''' <summary>
	''' Follows the same steps as the counterbore routine but fills a counter angle instead of a
	''' counter depth. It then recomputes one counter value from the filled fields. The
	''' recomputation runs even when the shape could not be read, and it runs while
	''' m_bDontUpdateHole is still True.
	''' </summary>
	Private Sub initEditHoleCsink()
		Dim shpData As New HoleCSink
		m_bDontUpdateHole = True
		If shpData.GetHoleInformationsByShape(m_objShapeHole) Then

			If shpData.IsImperial Then
				Me.ComboUOM.SelectedIndex = 1
			Else
				Me.ComboUOM.SelectedIndex = 0
			End If
			
			OptHoleCSink.Checked = True
			If shpData.isThread Then
				TabType.SelectedIndex = 1
				
				ToggleGas.Checked = shpData.isTypeGAS
				If ToggleGas.Checked Then
					Dim val = comboGasDim.FindStringExact(shpData.Code)
					If (val >= 0) Then
						comboGasDim.SelectedIndex = val
					End If
				Else
					ComboSTDDim.Text = shpData.Code
				End If
				
				txtThreadDepth.Text = FormatNumber(shpData.ThreadDepth, m_iPrecision, , , TriState.False).Replace(",", ".")
				txtCallout.Text = shpData.Callout
				If shpData.Callout <> "" Then
					ToggleCallout.Checked = True
				End If
				ToggleCalloutTD.Checked = shpData.CalloutTD
				toggleCalloutP.Checked = shpData.CalloutP
				ToggleCalloutH.Checked = shpData.CalloutH
				ToggleCalloutD1.Checked = shpData.CalloutD1
				ToggleCalloutC.Checked = shpData.CalloutC
				
				If Not shpData.IsImperial Then
					If ToggleGas.Checked = False Then
						Dim sPASSO1 As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
						Dim sPASSO2 As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)
						If (shpData.ThreadPitch <= Val(sPASSO1.Replace(",", "."))) Then
							Me.ComboPitch.SelectedIndex = 0
						Else
							Me.ComboPitch.SelectedIndex = 1
						End If
					Else
						Dim sPASSO1 As String = DataUtils.getPassoFilettoGasValue(Me.comboGasDim.Text, 0)
						Dim sPASSO2 As String = DataUtils.getPassoFilettoGasValue(Me.comboGasDim.Text, 0)
						If (shpData.ThreadPitch <= Val(sPASSO1.Replace(",", "."))) Then
							Me.ComboPitch.SelectedIndex = 0
						Else
							Me.ComboPitch.SelectedIndex = 1
						End If
					End If
					' Here the metric pitch keeps the plain ToString form, and the imperial branch
					' below rounds it to 4 decimals.
					txtPitch.Text = shpData.ThreadPitch.ToString.Replace(",", ".")
				Else
					DataUtils.populateComboTreadPerInches(ComboPitch, Conversion.Val(ComboSTDDim.Text.Replace(",", ".")))
					Dim val = Me.ComboPitch.FindStringExact(shpData.ThreadPerInch)
					If (val >= 0) Then
						Me.ComboPitch.SelectedIndex = val
					End If
					txtPitch.Text = FormatNumber(shpData.ThreadPitch, 4)
				End If
			Else
				TabType.SelectedIndex = 0

				ToggleGas.Checked = shpData.isTypeGAS
				If ToggleGas.Checked Then
					Dim val = comboGasDim.FindStringExact(shpData.Code)
					If (val >= 0) Then
						comboGasDim.SelectedIndex = val
					End If
				Else
					ComboSTDDim.Text = shpData.Diameter.ToString.Replace(",", ".")
				End If

				If Me.ComboToll.Items.Count > 0 Then
					Me.ComboToll.SelectedIndex = shpData.TollID
					If (Not (shpData.HToll = 0)) Then
						Me.ToggleToll.Checked = True
					End If
				End If
				Me.ToggleApplyColor.Checked = shpData.ApplyHoleColor
				If shpData.HoleColor <> "" Then
					Dim AM_split() As String = Split(shpData.HoleColor, ";")
					Dim AM_A As Integer = Val(AM_split(0))
					Dim AM_R As Integer = Val(AM_split(1))
					Dim AM_G As Integer = Val(AM_split(2))
					Dim AM_B As Integer = Val(AM_split(3))
					ComboHoleColor.Color = Color.FromArgb(AM_A, AM_R, AM_G, AM_B)
					If AM_split.Length > 4 Then
						If Not (AM_split(4) = "") Then
							ComboHoleColor.Text = AM_split(4)
						End If
					End If
				End If
			End If
			
			Me.ComboLength.Text = FormatNumber(shpData.Depth, m_iPrecision, , , TriState.False).Replace(",", ".")
			' For a plain countersink, txtThreadDepth is given the hole depth, so the thread-depth
			' field is not left with an older value.
			If Not shpData.isThread Then txtThreadDepth.Text = FormatNumber(shpData.Depth, m_iPrecision, , , TriState.False).Replace(",", ".")
			ToggleThrough.Checked = shpData.isThrough
			Me.ComboCounterDiameter.Text = shpData.CounterDiameter.ToString.Replace(",", ".")
			Me.ComboCounterAngle.Text = shpData.CounterAngle.ToString.Replace(",", ".")
			Me.ComboTaperAngle.Text = shpData.TaperAngle.ToString.Replace(",", ".")
			If shpData.TaperAngle <> 0 Then ToggleApplyTaper.Checked = True
			If shpData.BottomAngle = 0 Then
				ToggleBottomFlat.Checked = True
				ComboBottomAngle.Enabled = False
			Else
				ComboBottomAngle.Text = shpData.BottomAngle
				ToggleBottomFlat.Checked = False
				ComboBottomAngle.Enabled = True
			End If
		End If
		
		' When ToggleSetC is enabled and checked, the counter diameter is recalculated. In every
		' other case the counter depth is recalculated.
		If ToggleSetC.Enabled = True Then
			If ToggleSetC.Checked Then
				CalcCounterDiam()
			Else
				CalcCounterDepth()
			End If
		Else
			CalcCounterDepth()
		End If
		shpData = Nothing
		m_bDontUpdateHole = False
	End Sub

#End Region

#Region "Edit Hole - CDrill"
	''' <summary>
	''' Fills the form for a counterdrilled hole. It follows the counterbore steps but sets both the
	''' counter depth and the counter angle.
	''' </summary>
	Private Sub initEditHoleCDrill()
		Dim shpData As New HoleCDrill
		m_bDontUpdateHole = True
		If shpData.GetHoleInformationsByShape(m_objShapeHole) Then

			If shpData.IsImperial Then
				Me.ComboUOM.SelectedIndex = 1
			Else
				Me.ComboUOM.SelectedIndex = 0
			End If

			OptHoleCDrill.Checked = True
			If shpData.isThread Then
				TabType.SelectedIndex = 1
				ToggleGas.Checked = shpData.isTypeGAS
				If ToggleGas.Checked Then
					Dim val = comboGasDim.FindStringExact(shpData.Code)
					If (val >= 0) Then
						comboGasDim.SelectedIndex = val
					End If
				Else
					ComboSTDDim.Text = shpData.Code
				End If

				txtThreadDepth.Text = FormatNumber(shpData.ThreadDepth, m_iPrecision, , , TriState.False).Replace(",", ".")

				txtCallout.Text = shpData.Callout
				If shpData.Callout <> "" Then
					ToggleCallout.Checked = True
				End If

				ToggleCalloutTD.Checked = shpData.CalloutTD
				toggleCalloutP.Checked = shpData.CalloutP
				ToggleCalloutH.Checked = shpData.CalloutH
				ToggleCalloutD1.Checked = shpData.CalloutD1
				ToggleCalloutC.Checked = shpData.CalloutC
				If Not shpData.IsImperial Then
					If ToggleGas.Checked = False Then
						Dim sPASSO1 As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 0)
						Dim sPASSO2 As String = DataUtils.getPassoFilettoValue(Val(ComboSTDDim.Text.Replace(",", ".")), 1)
						If (shpData.ThreadPitch <= Val(sPASSO1.Replace(",", "."))) Then
							Me.ComboPitch.SelectedIndex = 0
						Else
							Me.ComboPitch.SelectedIndex = 1
						End If
					Else
						Dim sPASSO1 As String = DataUtils.getPassoFilettoGasValue(Me.comboGasDim.Text, 0)
						Dim sPASSO2 As String = DataUtils.getPassoFilettoGasValue(Me.comboGasDim.Text, 0)
						If (shpData.ThreadPitch <= Val(sPASSO1.Replace(",", "."))) Then
							Me.ComboPitch.SelectedIndex = 0
						Else
							Me.ComboPitch.SelectedIndex = 1
						End If
					End If

					txtPitch.Text = shpData.ThreadPitch.ToString.Replace(",", ".")
				Else
					DataUtils.populateComboTreadPerInches(ComboPitch, Conversion.Val(ComboSTDDim.Text.Replace(",", ".")))
					Dim val = Me.ComboPitch.FindStringExact(shpData.ThreadPerInch)
					If (val >= 0) Then
						Me.ComboPitch.SelectedIndex = val
					End If
					txtPitch.Text = FormatNumber(shpData.ThreadPitch, 4)
				End If
			Else
				TabType.SelectedIndex = 0

				ToggleGas.Checked = shpData.isTypeGAS
				If ToggleGas.Checked Then
					Dim val = comboGasDim.FindStringExact(shpData.Code)
					If (val >= 0) Then
						comboGasDim.SelectedIndex = val
					End If
				Else
					ComboSTDDim.Text = shpData.Diameter.ToString.Replace(",", ".")
				End If

				If Me.ComboToll.Items.Count > 0 Then
					Me.ComboToll.SelectedIndex = shpData.TollID
					If (Not (shpData.HToll = 0)) Then
						Me.ToggleToll.Checked = True
					End If
				End If
				Me.ToggleApplyColor.Checked = shpData.ApplyHoleColor
				If shpData.HoleColor <> "" Then
					Dim AM_split() As String = Split(shpData.HoleColor, ";")
					Dim AM_A As Integer = Val(AM_split(0))
					Dim AM_R As Integer = Val(AM_split(1))
					Dim AM_G As Integer = Val(AM_split(2))
					Dim AM_B As Integer = Val(AM_split(3))
					ComboHoleColor.Color = Color.FromArgb(AM_A, AM_R, AM_G, AM_B)
					If AM_split.Length > 4 Then
						If Not (AM_split(4) = "") Then
							ComboHoleColor.Text = AM_split(4)
						End If
					End If
				End If
			End If
			
			Me.ComboLength.Text = FormatNumber(shpData.Depth, m_iPrecision, , , TriState.False).Replace(",", ".")
			ToggleThrough.Checked = shpData.isThrough
			Me.ComboCounterDiameter.Text = shpData.CounterDiameter.ToString.Replace(",", ".")
			Me.ComboCounterDepth.Text = shpData.CounterDepth.ToString.Replace(",", ".")
			Me.ComboCounterAngle.Text = shpData.CounterAngle.ToString.Replace(",", ".")
			Me.ComboTaperAngle.Text = shpData.TaperAngle.ToString.Replace(",", ".")
			If shpData.TaperAngle <> 0 Then ToggleApplyTaper.Checked = True
			If shpData.BottomAngle = 0 Then
				ToggleBottomFlat.Checked = True
				ComboBottomAngle.Enabled = False
			Else
				ComboBottomAngle.Text = shpData.BottomAngle
				ToggleBottomFlat.Checked = False
				ComboBottomAngle.Enabled = True
			End If
		End If
		shpData = Nothing
		m_bDontUpdateHole = False
	End Sub

#End Region

#Region "TreeView Holes"
	Private Sub populateTreeViewHoles()
		If m_objPartToDrill Is Nothing Then Exit Sub
		Dim i As Integer

		' The list and the tree are rebuilt together, so the n-th root node and the n-th list
		' entry always refer to the same shape. SelectHoleUsingNode depends on this pairing.
		m_HoleArrList = New ArrayList
		TreeViewHoles.Nodes.Clear()

		' Holes
		Dim currCompKids2 = m_objPartToDrill.Components(EyeShapeComponentTypes.eyeChildren)
		' Only the shapes of the first child component are scanned. COM collections here are
		' 1-based, and each node's key is the shape's position i in that collection.
		For i = 1 To currCompKids2.Item(1).Shapes.Count
			Dim currKid = currCompKids2.Item(1).Shapes.Item(i)
			If (currKid.Type = EyeShapeTypes.eyeHoleShape) Then
				Dim c As Object = currKid.Components(EyeShapeComponentTypes.eyeHoleProfiles).Item(1)
				' Only holes whose first profile performs a subtract operation are listed.
				If (c.Variable(EyeSolidComponentVariables.eyeVariableOperation).value = EyeShapeOperationTypes.eyeOperationSubtract) Then
					' Threaded holes get 4 added to their type, and the result minus 1 serves as
					' both the image index and the tag. For example, a threaded type 3 becomes 7,
					' giving tag 6. Types of 0 or less get no node.
					Dim currType As Integer = Utils.GetHoleType(currKid)
					If Utils.IsHoleThread(currKid) Then currType += 4
					If currType > 0 Then
						Dim newNode As UltraTreeNode = TreeViewHoles.Nodes.Add(i.ToString, currKid.name)
						newNode.Override.NodeAppearance.Image = currType - 1
						newNode.Override.ExpandedNodeAppearance.Image = currType - 1
						newNode.Tag = currType - 1
						m_HoleArrList.Add(currKid)

						If m_objShapeHole Is currKid Then
						End If
					End If
				End If
			End If
		Next
	End Sub
#End Region

	''' <summary>
	''' The last selected node decides which hole is loaded into the form. Afterwards every selected
	''' node's shape is selected in the scene.
	''' </summary>
	Private Sub SelectHoleUsingNode()
		If (TreeViewHoles.SelectedNodes Is Nothing) Then Exit Sub
		If (TreeViewHoles.SelectedNodes.Count <= 0) Then Exit Sub
		Dim NodoSel = TreeViewHoles.SelectedNodes(TreeViewHoles.SelectedNodes.Count - 1)
		If NodoSel Is Nothing Then Exit Sub
		' Adding 1 to the tag restores the type number, and subtracting 4 folds threaded holes
		' onto their plain routine. For example, tag 6 gives 7 and then 3, which is countersink.
		' Each routine reads whether the hole is threaded from the shape itself.
		Dim type As Integer = NodoSel.Tag + 1
		If (type > 4) Then type -= 4
		' Any exception raised here, such as a tag that is not numeric or an index outside the
		' list, ends the method without a message.
		Try
			' The node's Index is its position among the root nodes, which matches its position in
			' m_HoleArrList.
			Dim ShpHole = m_HoleArrList(NodoSel.Index)
			If (Not (ShpHole Is Nothing)) Then
				m_objShapeHole = ShpHole
			End If

			Select Case type
				Case 1
					initEditHoleSimple()
				Case 2
					initEditHoleCBore()
				Case 3
					initEditHoleCsink()
				Case 4
					initEditHoleCDrill()
			End Select
			' The scene selection is cleared first, so that afterwards it matches the tree's
			' current multi-selection.
			m_objShapeHole.Page.ClearSelectedItems
			Dim count As Integer = TreeViewHoles.SelectedNodes.Count - 1
			For index As Integer = 0 To count
				NodoSel = TreeViewHoles.SelectedNodes(index)
				ShpHole = m_HoleArrList(NodoSel.Index)
				If (Not (ShpHole Is Nothing)) Then
					Utils.SelectShapeInScene(ShpHole)
				End If
			Next
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Proposes a setting name built from the diameter label, the size, "x", the length and the
	''' type code. For example, label "D", size 8, length 20 and a counterbore give "D8x20 Type CB".
	''' The user can edit the name; a name that is blank after Trim saves nothing, and the list is
	''' refilled only when the save succeeds.
	''' </summary>
	Private Sub BtnSaveSettings_Click(sender As System.Object, e As System.EventArgs) Handles BtnSaveSettings.Click
		'prendo il nome del file
		Dim SettingName As String = ""
		' "S" is the default code, kept when none of the other three hole options is checked.
		Dim sTypeHole As String = "S"
		If OptHoleCBore.Checked Then
			sTypeHole = "CB"
		ElseIf OptHoleCSink.Checked Then
			sTypeHole = "CS"
		ElseIf OptHoleCDrill.Checked Then
			sTypeHole = "CD"
		End If

		If ToggleGas.Checked Then
			SettingName = lblDiam.Text & comboGasDim.Text & "x" & ComboLength.Text & " Type " & sTypeHole
		Else
			SettingName = lblDiam.Text & ComboSTDDim.Text & "x" & ComboLength.Text & " Type " & sTypeHole
		End If

		Dim fSaveSettingName As New dlgSettingName
		fSaveSettingName.txtSettingName.Text = SettingName
		If fSaveSettingName.ShowDialog() = Windows.Forms.DialogResult.OK Then
			SettingName = fSaveSettingName.txtSettingName.Text.Trim()
			If SettingName <> "" Then
				If DataUtils.SaveHoleSettings(SettingName, Me, Me.ComboUOM.SelectedIndex) Then
					DataUtils.populateComboSettings(ComboSettings, Me.ComboUOM.SelectedIndex)
				End If
			End If
		End If
		fSaveSettingName = Nothing

	End Sub
	''' <summary>
	''' Apply and delete are enabled only for entries with a positive ID; entries with an ID of 0 or
	''' below disable both buttons.
	''' </summary>
	Private Sub ComboSettings_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboSettings.SelectedIndexChanged
		Dim selezione As SettingInfo = Me.ComboSettings.SelectedItem
		Dim Id As Integer = selezione.ID
		If Id > 0 Then
			Me.btnApplySetting.Enabled = True
			Me.btnDeleteSetting.Enabled = True
		Else
			Me.btnApplySetting.Enabled = False
			Me.btnDeleteSetting.Enabled = False
		End If
	End Sub

	Private Sub btnApplySetting_Click(sender As System.Object, e As System.EventArgs) Handles btnApplySetting.Click
		Dim selezione As SettingInfo = Me.ComboSettings.SelectedItem
		Dim Id As Integer = selezione.ID
		If Id > 0 Then
			' The whole form and the current unit index are passed on, and the stored values are
			' loaded into the controls from there.
			DataUtils.getHoleSettings(Id, Me, Me.ComboUOM.SelectedIndex)
		End If
	End Sub

	Private Sub btnDeleteSetting_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteSetting.Click
		Try
			If Not Me.ComboSettings.SelectedItem Is Nothing Then
				Dim selezione As SettingInfo = Me.ComboSettings.SelectedItem
				Dim Id As Integer = selezione.ID
				If Id > 0 Then
					' After a successful delete the list is refilled, and both buttons are
					' disabled because nothing is selected anymore.
					If DataUtils.deleteHoleSettings(Id, Me.ComboUOM.SelectedIndex) Then
						DataUtils.populateComboSettings(ComboSettings, Me.ComboUOM.SelectedIndex)
						Me.btnApplySetting.Enabled = False
						Me.btnDeleteSetting.Enabled = False
					End If
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub
	Private Sub ComboToll_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboToll.SelectedIndexChanged
		' se sono qui ho selezionato una tolleranza nella combo
		Try
			UpdateLabelRealDiameter()
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Shows the effective diameter in lblDReal. On the thread tab it is the nominal size minus the
	''' pitch, so 10 and 1.5 give 8.5. On the plain tab it is the nominal size, plus the tolerance
	''' offset from getTollValue when the tolerance is on and one is selected. For example, an
	''' offset of 0.015 turns 10 into 10.015.
	''' </summary>
	Private Sub UpdateLabelRealDiameter()
		Dim shapeDiameter As Double
		shapeDiameter = Val(ComboSTDDim.Text.Replace(",", "."))
		If (Not Me.TabType.SelectedIndex = 0) Then
			shapeDiameter = shapeDiameter - Val(txtPitch.Text.Replace(",", "."))
		Else
			If (Not Me.ToggleToll.Checked = True) Then
				lblDReal.Text = shapeDiameter
				Exit Sub
			End If
			If ComboToll.SelectedIndex < 0 Then
				lblDReal.Text = shapeDiameter
				Exit Sub
			End If
			shapeDiameter = shapeDiameter + DataUtils.getTollValue(shapeDiameter, ComboToll.SelectedIndex, Me.ComboUOM.SelectedIndex)
		End If
		lblDReal.Text = shapeDiameter
	End Sub

End Class
