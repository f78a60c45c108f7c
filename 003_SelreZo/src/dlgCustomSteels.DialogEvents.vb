' Lets the user set up a custom steel part, either as a new part at a placement or as an edit of
' an existing component. The properties must be set before the form loads, because Load reads
' them. Load restores the window position, list view layout and toggle states from saved settings
' and fills the combos. It then branches on OnEdit and on whether the placement has a drop-over
' shape, fills the dialog and positions the part in the scene. On close, temporary arrow shapes
' are deleted, both elements get Transparency 1 and, when not editing, the part shape is deleted
' and the interactor reset.
Partial Public Class dlgCustomSteels
	Inherits System.Windows.Forms.Form

#Region "Declarations"

	Private m_objPage As Object

#End Region

	Public Sub New()

		' This runs before InitializeComponent, so any language it selects is already in effect
		' when the controls are built.
		Call Utils.setActiveLanguage()

		InitializeComponent()

	End Sub

#Region "Properties"
	Public WriteOnly Property ICPage() As Object
		Set(ByVal objValue As Object)
			m_objPage = objValue
		End Set
	End Property

	''' <summary>
	''' When True, Load skips all placement handling, disables the three top buttons and fills the
	''' dialog from the component given through ComponentToEdit.
	''' </summary>
	Public Property OnEdit() As Boolean
		Get
			OnEdit = m_bOnEdit
		End Get
		Set(ByVal bValue As Boolean)
			m_bOnEdit = bValue
		End Set
	End Property

	''' <summary>
	''' When OnEdit is False, Load reads the drop-over shape, the attach flags and the position and
	''' rotation vectors from this, so it must be set first.
	''' </summary>
	Public WriteOnly Property Placement() As Placement
		Set(ByVal cValue As Placement)
			m_cPlacement = cValue
		End Set
	End Property

	Public WriteOnly Property ComponentToEdit() As Object
		Set(ByVal objValue As Object)
			' Assigning an object that is not SelreZo fails at this conversion.
			m_cCompToEdit = objValue
		End Set
	End Property


	''' <summary>
	''' Load positions this shape in the scene, and FormClosing deletes it when not editing.
	''' </summary>
	Public WriteOnly Property PartToEdit() As Object
		Set(ByVal objValue As Object)
			m_objShapePart = objValue
		End Set
	End Property

#End Region

#Region "Dialog Events"

	Private Sub dlgSteels_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		Dim objIShape As Object

		Call DataUtils.populateGridComboWithCustomNames(Me.ComboCustomTitles)

		' The setting is saved as Val(Checked), which is -1 or 0, so Val then CBool turns any
		' non-zero value into True; the default 1 means on.
		Me.ToggleTriBall.Checked = CBool(Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "TriBall", 1)))

		' When nothing is saved yet, the form keeps its current position.
		Me.Top = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "Top", Me.Top))
		Me.Left = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "Left", Me.Left))

		' These checks use the area of all screens together. Example: a saved Left beyond the right
		' edge of every screen becomes half the primary screen width.
		If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
		If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
		' A Left to the left of every screen snaps to the virtual screen's left edge, which is
		' negative when a monitor sits left of the primary one.
		If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
		' A Top above every screen is moved to the top edge.
		If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

		Me.UltraListViewSteels.Width = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "ListView_W", Me.UltraListViewSteels.Width))
		Me.UltraListViewSteels.Height = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "ListView_H", Me.UltraListViewSteels.Height))
		Me.UltraListViewSteels.View = Val(GetSetting("IronPROXT-CustomSteels", "Dialog", "View", 1))

		' Each item is 5 pixels wider and taller than its image, with no extra spacing.
		Me.UltraListViewSteels.ViewSettingsIcons.ImageSize = New Size(130, 85)
		Me.UltraListViewSteels.ViewSettingsIcons.Spacing = New Size(0, 0)
		Me.UltraListViewSteels.ViewSettingsIcons.ItemSize = New Size(135, 90)

		' GetSetting returns a string, which is converted to Boolean on assignment; by default the
		' configuration applies to the part only.
		Me.tsApplyConfPart.Checked = GetSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Part", True)
		Me.tsApplyConfAss.Checked = GetSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Ass", False)
		Me.tsApplyConfScene.Checked = GetSetting("IronPROXT-CustomSteels", "Dialog", "ApplyConf2Scene", False)

		' This stays True until the end of Load, marking the span in which controls are filled by
		' code.
		m_bOnInit = True

		Call initGridCustom()

		ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
		ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
		ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
		ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
		' Four part number modes; the first is preselected.
		ComboPNMode.SelectedIndex = 0

		ComboOrientStart.Items.Add(My.Resources.ORIENT_0)
		ComboOrientStart.Items.Add(My.Resources.ORIENT_1)
		ComboOrientStart.Items.Add(My.Resources.ORIENT_2)
		ComboOrientStart.Items.Add(My.Resources.ORIENT_3)
		ComboOrientStart.SelectedIndex = 0
		ComboOrientEnd.Items.Add(My.Resources.ORIENT_0)
		ComboOrientEnd.Items.Add(My.Resources.ORIENT_1)
		ComboOrientEnd.Items.Add(My.Resources.ORIENT_2)
		ComboOrientEnd.Items.Add(My.Resources.ORIENT_3)
		ComboOrientEnd.SelectedIndex = 0

		Call DataUtils.populateComboGroup(Me.ComboGroup)

		' This is filled only in the drop-over branch; the loop after the OK check compares it
		' with each shape name to pick the active entry.
		Dim strCodeIShape As String = ""

		If m_bOnEdit = False Then

			If Not m_cPlacement.TShapeOverDrop Is Nothing Then

				m_cCompToEdit = New SelreZo(m_cPlacement.TShapeOverDrop.instanceshape)
				Call populateComboMaterial(m_cCompToEdit.FileMaterial)

				If Not m_cCompToEdit.ShapePart Is Nothing Then

					strCodeIShape = m_cCompToEdit.ActiveIShapeName

					' On a start attach, drop-over point 0 keeps the tapers and any other point
					' clears both angles.
					If m_cPlacement.AttachedToStart Then
						If m_cPlacement.OverDropAttachPointIndex = 0 Then
							'Conservo impostazioni
						Else
							m_cCompToEdit.StartTaperAngle = 0
							m_cCompToEdit.EndTaperAngle = 0
						End If
					End If

					If m_cPlacement.AttachedToEnd Then
						If m_cPlacement.OverDropAttachPointIndex = 1 Then

							Dim dStartTaperAngle As Double = m_cCompToEdit.StartTaperAngle
							Dim nStartTaperOrientation As Integer = m_cCompToEdit.StartTaperOrientation

							' When the part lands on the end point, the start and end tapers swap.
							' Orientation 3 and 1 mirror into each other and any other value is
							' copied as is. The old start orientation goes to the end mirrored the same way.
							m_cCompToEdit.StartTaperAngle = m_cCompToEdit.EndTaperAngle
							If m_cCompToEdit.EndTaperOrientation = 3 Then
								m_cCompToEdit.StartTaperOrientation = 1
							ElseIf m_cCompToEdit.EndTaperOrientation = 1 Then
								m_cCompToEdit.StartTaperOrientation = 3
							Else
								m_cCompToEdit.StartTaperOrientation = m_cCompToEdit.EndTaperOrientation
							End If
							m_cCompToEdit.EndTaperAngle = dStartTaperAngle
							' This uses the start orientation saved before it was overwritten, so
							' for example a start orientation 3 and end orientation 1 become start
							' 3 and end 1 after the swap.
							m_cCompToEdit.EndTaperOrientation = If(nStartTaperOrientation = 3, 1, If(nStartTaperOrientation = 1, 3, nStartTaperOrientation))
						Else
							m_cCompToEdit.StartTaperAngle = 0
							m_cCompToEdit.EndTaperAngle = 0
						End If
					End If

					' A free placement has no tapers, and the top buttons stay off because btnTop
					' acts only on attached placements.
					If m_cPlacement.AttachedToStart = False And m_cPlacement.AttachedToEnd = False Then
						m_cCompToEdit.StartTaperAngle = 0
						m_cCompToEdit.EndTaperAngle = 0
						btnTop.Enabled = False
						BtnTop1.Enabled = False
						btnTop2.Enabled = False
					End If

					Call updateDialog()

					m_cCompToEdit = Nothing

				Else

					' With no shape part, saved settings are loaded and control jumps to Code.
					Call getSettings()
					GoTo Code

				End If

			Else

				Call populateComboMaterial("CustomProfiles.dat")
				btnTop.Enabled = False
				BtnTop1.Enabled = False
				btnTop2.Enabled = False

				Call getSettings()
				GoTo Code

			End If

' All three non-edit paths reach this block: two by GoTo and the drop-over path with a shape part
' by falling through after updateDialog.
Code:

			' The next lines read m_cCompToEdit, which the drop-over path has just cleared, so
			' they depend on updateComponent leaving a component there.
			Call updateComponent()
			Call populateComboMaterial(m_cCompToEdit.ProfilGroup, m_cCompToEdit.ProfilModelName)

			Call SetDefaultMaterial(m_cCompToEdit.ProfilGroup, m_cCompToEdit.ProfilModelName)

		Else

			' In edit mode there is no attach choice, so the top buttons are off and
			' ComponentToEdit must already hold the component.
			btnTop.Enabled = False
			BtnTop1.Enabled = False
			btnTop2.Enabled = False

			Call populateComboMaterial(m_cCompToEdit.FileMaterial)

			Call updateDialog()

		End If

		' The shape combo, the active shape selection and the scene placement run only while OK is
		' enabled.
		If btnOk.Enabled = True Then

			Call populateComboShapes()

			' The combo index can match the list index because populateComboShapes adds one entry
			' per shape in list order; matching ignores case.
			For cnt As Integer = 0 To m_cCompToEdit.ISHapeList.Count - 1
				objIShape = m_cCompToEdit.ISHapeList(cnt)
				If objIShape.name.ToString.ToLower = strCodeIShape.ToLower Then
					ComboIShapeActive.SelectedIndex = cnt
					Exit For
				End If
			Next

			If Not m_objShapePart Is Nothing Then
				Call Utils.SelectShapeInScene(m_objShapePart)
				If m_bOnEdit = False Then

					' Runs the triball handler as if the button had been clicked.
					Call btnTriBall_Click(Nothing, Nothing)

					If Not m_cPlacement.TShapeOverDrop Is Nothing Then
						' When the connector call returns False, the part falls back to the
						' placement's stored position and rotation.
						If SetConnector.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement) = True Then
							'Devo fare niente xche lo sposta lui
						Else
							Call Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
							Call Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
						End If
					Else
						Call Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
						Call Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
					End If
					' After positioning, the component's values are applied to the part.
					Call m_cCompToEdit.UpdatePart(m_objShapePart)
				End If

			End If

		End If

		m_bOnInit = False

	End Sub

	''' <summary>
	''' Each cleanup step has its own Try, so a failure in one does not skip the rest; errors are
	''' discarded.
	''' </summary>
	Private Sub dlgSteels_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

		If Not m_objShapePart Is Nothing Then

			' The page is read first, because the part reference may be cleared below while the
			' page is still needed for the interactor and focus.
			Dim objPage As Object = m_objShapePart.page
			Dim cSUtils As New ICAOCommon.SceneUtils

			Try
				If Not m_objShapeArrowDrop Is Nothing Then cSUtils.DeleteShape(m_objShapeArrowDrop)
			Catch ex As Exception

			End Try

			Try
				If Not m_objShapeArrowLand Is Nothing Then cSUtils.DeleteShape(m_objShapeArrowLand)
			Catch ex As Exception

			End Try


			Dim cPart As interop.ICApiIronCAD.IZPart

			Try
				cPart = m_cIZElement
				' Both elements share one Try, so a failure on the first also skips the drop-over
				' element.
				cPart.SurfaceFinish.Transparency = 1
				cPart.Regenerate()

				If Not m_cPlacement Is Nothing Then

					cPart = m_cPlacement.IZElementOverDrop
					cPart.SurfaceFinish.Transparency = 1
					cPart.Regenerate()

				End If

			Catch ex As Exception

			End Try

			' When not editing, the part shape is deleted and all references are cleared; in edit
			' mode the part stays in the scene.
			If m_bOnEdit = False Then

				Try

					Try
						cSUtils.DeleteShape(m_objShapePart)
					Catch ex As Exception

					End Try
					m_cCompToEdit = Nothing
					m_cPlacement = Nothing
					m_objShapePart = Nothing
					m_cIZElement = Nothing

					Utils.ResetInteractor(objPage)

				Catch ex As Exception

				End Try

			End If

			Try

				Dim objHandle As Integer

				' Focus goes back to the host application's window through its handle.
				objHandle = objPage.application.HWND

				apiSetFocus(objHandle)

				If Me.ToggleTriBall.Checked = False Then

					Utils.ResetInteractor(objPage)

				End If


			Catch ex As Exception

			End Try

		End If

	End Sub

	''' <summary>
	''' Each time the form is activated, the scene selection is checked again if a part exists.
	''' </summary>
	Private Sub dlgSteels_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated

		If Not m_objShapePart Is Nothing Then

			Call verifySelection()

		End If

	End Sub

	Private Sub dlgSteels_MouseEnter(sender As System.Object, e As System.EventArgs) Handles MyBase.MouseEnter

		Call verifySelection()

	End Sub

	'Imposta la variabile di verifica presenza del triball

	Private Sub ToggleTriBall_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ToggleTriBall.CheckedChanged

		' Stored as -1 or 0; Load reads it back with CBool(Val(...)).
		Call SaveSetting("IronPROXT-CustomSteels", "Dialog", "TriBall", Val(ToggleTriBall.Checked))

	End Sub

	''' <summary>
	''' The top buttons follow the toggle only for a new part attached at the start or end of a
	''' drop-over shape; otherwise they keep the state Load gave them.
	''' </summary>
	Private Sub ToggleCreateJTAttach_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ToggleCreateJTAttach.CheckedChanged

		If m_cPlacement Is Nothing Then Exit Sub
		If m_cPlacement.AttachedToStart = False And m_cPlacement.AttachedToEnd = False Then Exit Sub

		If m_bOnEdit = False Then
			If Not m_cPlacement.TShapeOverDrop Is Nothing Then
				btnTop.Enabled = ToggleCreateJTAttach.Checked
				BtnTop1.Enabled = ToggleCreateJTAttach.Checked
				btnTop2.Enabled = ToggleCreateJTAttach.Checked
			End If
		End If

	End Sub

	''' <summary>
	''' Swaps the attach points: a start attach gets landing point 1 and drop-over point 0, an end
	''' attach the reverse, and the connector then moves the part. If both flags are set, the end
	''' attach is applied last. Errors are swallowed, including a placement that is Nothing.
	''' </summary>
	Private Sub btnTop_Click(sender As System.Object, e As System.EventArgs) Handles btnTop.Click

		Try

			If m_cPlacement.AttachedToStart Then
				m_cPlacement.LandingAttachPointIndex = 1
				m_cPlacement.OverDropAttachPointIndex = 0
				Call SetConnector.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
			End If

			If m_cPlacement.AttachedToEnd Then
				m_cPlacement.LandingAttachPointIndex = 0
				m_cPlacement.OverDropAttachPointIndex = 1
				Call SetConnector.setConnectorPosition(m_cPlacement.TShapeOverDrop.instanceshape, m_objShapePart, m_cPlacement)
			End If

		Catch ex As Exception

		End Try

	End Sub

#End Region

	'**************************************************************************
	'Populate Combo Shapes
	'**************************************************************************
	Private Sub populateComboShapes()
		' The combo is enabled only if some shape name starts with "_". Then every shape is listed
		' and the last unsuppressed one preselected. Example: "_A" suppressed, "_B" not, "C"
		' suppressed gives A, B, C with index 1 selected; if all are suppressed, index 0 is
		' selected.
		Dim bIShapeActive As Boolean = False

		ComboIShapeActive.Items.Clear()

		For cnt = 0 To m_cCompToEdit.ISHapeList.Count - 1
			Dim objIShape As Object = m_cCompToEdit.ISHapeList(cnt)
			If objIShape.name.ToString.StartsWith("_") = True Then
				bIShapeActive = True
				Exit For
			End If
		Next

		If bIShapeActive Then

			ComboIShapeActive.Enabled = True
			ToolStripDropDownButton1.Visible = True

			Dim nIndex As Integer = 0

			For cnt = 0 To m_cCompToEdit.ISHapeList.Count - 1
				Dim objIShape As Object = m_cCompToEdit.ISHapeList(cnt)
				If objIShape.suppressed = False Then nIndex = cnt
				' The leading underscore is cut from a name that has one.
				Dim strName As String = objIShape.name.ToString
				ComboIShapeActive.Items.Add(If(strName.StartsWith("_"), strName.Substring(1), strName))
			Next

			ComboIShapeActive.SelectedIndex = nIndex

		Else

			ComboIShapeActive.Enabled = False
			ToolStripDropDownButton1.Visible = False

		End If


	End Sub

End Class
