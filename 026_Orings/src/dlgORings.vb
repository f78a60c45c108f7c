' Dialog that inserts a new O-ring component into the active CAD page, or edits an existing one,
' using standard data files chosen through a cascade of combos: norm, normative, code, shaft
' diameter, torus diameter and material. On load it restores saved options and window position. It
' then either builds a component at the supplied placement (insertion) or fills the controls from
' ComponentToEdit (edit). Every Apply goes through updateComponent, which asks GetUpdateMode
' whether geometry must be rebuilt (1), only part and BOM data rewritten (2) or nothing changed
' (0), and then copies the control values into the Oring object and the scene shape. Shared state
' lives in the m_ fields: m_objShapePart is the scene shape, m_bOnEdit switches insertion and edit
' behaviour, and m_bOnInit and m_bDontUpdateDialog stop event handlers from feeding back into each
' other while controls are set in code.
Imports System.Runtime.InteropServices

''' <summary>
''' Callers set the write-only properties (Placement, PartToEdit, ComponentToEdit, OnEdit,
''' IsOnSolidEdge, LicenseExpired, IDNormativa) before the form loads, because dlgORings_Load reads
''' them once to choose between the insertion and edit paths.
''' </summary>
Public Class dlgORings
   ''' <summary>
   ''' False while inserting a new O-ring and true when editing an existing one. The first Apply
   ''' also sets it to true, so later applies update the same shape and closing no longer deletes
   ''' it.
   ''' </summary>
   Private m_bOnEdit As Boolean
   ''' <summary>
   ''' True only while dlgORings_Load runs; the custom-data text handlers and
   ''' TabTypes_SelectedTabChanged return early while it is set.
   ''' </summary>
   Private m_bOnInit As Boolean
   ''' <summary>
   ''' Raised by SyncComboCode while it selects a code from code, so the ComboCode and
   ''' ComboDiamTorus handlers do not push that selection back into the diameter combos.
   ''' </summary>
   Private m_bDontUpdateDialog As Boolean
   ''' <summary>
   ''' Index of the selected entry in ComboNorma; it chooses the library data folder through
   ''' GetLibraryDataFolder.
   ''' </summary>
   Private m_iIDNorma As Integer
   ''' <summary>
   ''' Passed to GetLibraryCompFolder and GetLibraryINIFile; it is set to 0 in dlgORings_Load and
   ''' not assigned anywhere else in this class.
   ''' </summary>
   Private m_iIDFamily As Integer
   ''' <summary>
   ''' Component type: 1, 2 and 6 belong to the shaft tab, and 3, 4 and 5 to the hole tab, matching
   ''' the tags of the option buttons in the two drop-down buttons.
   ''' </summary>
   Private m_iIDComponent As Integer
   ''' <summary>
   ''' Insertion data from the caller (page, parent, edge diameter, position, rotation); read when a
   ''' new shape is created and by the automatic size search.
   ''' </summary>
   Private m_cPlacement As Placement
   ''' <summary>
   ''' Scene shape holding the O-ring; Nothing means no shape exists yet, which GetUpdateMode and
   ''' updateComponent treat as an insertion.
   ''' </summary>
   Private m_objShapePart As Object
   ''' <summary>
   ''' Taken from the Oring object after each update or dialog refresh; btnInfo_Click uses its
   ''' Application, so it must be set before that button is used.
   ''' </summary>
   Private m_cIZElement As interop.ICApiIronCAD.IZElement
   Private m_bIsOnSolidEdge As Boolean
   Private m_bLicenseExpired As Boolean
   ''' <summary>
   ''' Data object for the O-ring being inserted or edited; Nothing until updateComponent creates
   ''' one or the caller passes ComponentToEdit.
   ''' </summary>
   Private m_cCompToEdit As Oring

   ''' <summary>
   ''' Standard Win32 keyboard message codes; only WM_KEYDOWN is posted, by btnTriBall_Click.
   ''' </summary>
   Private Const WM_KEYDOWN = &H100
   Private Const WM_KEYUP = &H101

	''' <summary>
	''' Utils.setActiveLanguage runs before InitializeComponent, so whatever it changes is already
	''' in place when the controls are built.
	''' </summary>
	Public Sub New()
		MyBase.New()
		Call Utils.setActiveLanguage()
		Call InitializeComponent()
	End Sub

	''' <summary>
	''' Any value set here is replaced whenever ComboNorma_SelectedIndexChanged runs, which happens
	''' during load when the norm combo is filled and selected.
	''' </summary>
	Public WriteOnly Property IDNormativa() As Integer
		Set(ByVal value As Integer)
			m_iIDNorma = value
		End Set
	End Property
	Public WriteOnly Property LicenseExpired() As Boolean
		Set(ByVal value As Boolean)
			m_bLicenseExpired = value
		End Set
	End Property
	Public Property OnEdit() As Boolean
		Get
			Return m_bOnEdit
		End Get
		Set(ByVal value As Boolean)
			m_bOnEdit = value
		End Set
	End Property
	Public WriteOnly Property Placement() As Placement
		Set(ByVal value As Placement)
			m_cPlacement = value
		End Set
	End Property
	''' <summary>
	''' The Object is stored into an Oring-typed field, so the caller must pass an Oring or Nothing;
	''' any other type fails the implicit conversion.
	''' </summary>
	Public WriteOnly Property ComponentToEdit() As Object
		Set(ByVal value As Object)
			m_cCompToEdit = value
		End Set
	End Property
	''' <summary>
	''' The shape given here becomes m_objShapePart; in insertion mode, closing the dialog without
	''' applying deletes it.
	''' </summary>
	Public WriteOnly Property PartToEdit() As Object
		Set(ByVal value As Object)
			m_objShapePart = value
		End Set
	End Property
	Public Property IsOnSolidEdge() As Boolean
		Get
			Return m_bIsOnSolidEdge
		End Get
		Set(ByVal value As Boolean)
			m_bIsOnSolidEdge = value
		End Set
	End Property
	''' <summary>
	''' Win32 SetFocus and PostMessageA, used to give keyboard focus to the host application window
	''' and to post keys to it.
	''' </summary>
	Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
	Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

	''' <summary>
	''' Order matters: saved options and position come first, then the combos, then either
	''' getSettings plus an initial updateComponent(False) for insertion or updateDialog for
	''' editing. m_bOnInit stays true throughout so that handlers fired by these assignments skip
	''' their work. Any exception shows the init error and disables Apply, OK, the tri-ball button
	''' and the type tabs, so only Cancel remains useful.
	''' </summary>
	Private Sub dlgORings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Try
			' fill data in combo
			Call DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)

			' Defaults to 1 (checked) when no setting has been saved yet.
			ToggleTriBall.Checked = (Val(GetSetting("IronPROXT-ORings", "Dialog", "TriBall", 1)) <> 0)

			'recupera posizione precedente del dialogo
			Me.Top = Val(GetSetting("IronPROXT-ORings", "Dialog", "Top", Me.Top))
			' Restored coordinates are clamped to the virtual screen. A Left past its right edge,
			' for example 5000 on a desktop ending at 3840, is replaced by half the primary screen
			' width (960 for a 1920-wide screen). Values left of or above the virtual origin snap
			' to it.
			Me.Left = Val(GetSetting("IronPROXT-ORings", "Dialog", "Left", Me.Left))
			If (Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right) Then
				Me.Left = My.Computer.Screen.Bounds.Width / 2
			End If
			If (Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom) Then
				Me.Top = My.Computer.Screen.Bounds.Height / 2
			End If
			If (Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X) Then
				Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
			End If
			If (Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y) Then
				Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
			End If
			TabTypes.Tabs.Item(0).Text = My.Resources.SN_SHAFT
			TabTypes.Tabs.Item(1).Text = My.Resources.SN_HOLE

			' Starting component type is 1 (shaft); getSettings or the edit branch below replaces
			' it.
			m_iIDFamily = 0
			m_iIDComponent = 1
			' Set before any control is filled, so the handlers triggered below return early.
			m_bOnInit = True

			'setup tabella Custom
			Call initGridCustom()

			ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
			ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
			ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
			ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
			' Index 0 makes description and part number automatic;
			' ComboPNMode_SelectedIndexChanged handles the other three modes.
			ComboPNMode.SelectedIndex = 0

			' Without a licence the data tab is hidden, the part-number mode is forced to index 1
			' and the hollow mode and tri-ball button are disabled. getSettings later leaves the
			' hollow and part-number combos untouched in this case.
			If (m_bLicenseExpired) Then
				TabData.Visible = False
				PanelLicExpired.Left = 0
				PanelLicExpired.Visible = True
				ComboPNMode.SelectedIndex = 1
				ComboHollowMode.Enabled = False
				btnTriBall.Enabled = False
				Dim szAppName As String
				szAppName = "IronPROXT"
				If (Utils.IsICMechanical) Then
					szAppName = "IronCAD-Mechanical"
				End If
				' The label text carries a %s placeholder that receives the application name
				' chosen above.
				lblLicExpired.Text = lblLicExpired.Text.Replace("%s", szAppName)
			End If

			' Insertion gets a third hollow mode (index 2), while editing lists only the first
			' two. Index 2 can therefore be selected only in a dialog opened for insertion.
			If (Not m_bOnEdit) Then
				ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_NONE)
				ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ACTIVE)
				ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ONLYHOOLOW)
				ComboHollowMode.SelectedIndex = 0
				' The starting tab follows m_bIsOnSolidEdge: the shaft tab when it is set, the
				' hole tab otherwise.
				If (m_bIsOnSolidEdge) Then
					'metti la tab su Shaft , altrimenti su Hole
					TabTypes.Tabs(0).Selected = True
				Else
					TabTypes.Tabs(1).Selected = True
				End If
			Else
				ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_NONE)
				ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ACTIVE)
				ComboHollowMode.SelectedIndex = 0
				' In edit mode the component type comes from the object being edited.
				m_iIDComponent = m_cCompToEdit.IDTypeComponent
			End If

			' fill data in combo
			If (DataUtils.populateComboNorme(ComboNorma)) Then
				' Selecting index 0 raises ComboNorma_SelectedIndexChanged, which sets m_iIDNorma
				' and fills ComboNormative.
				ComboNorma.SelectedIndex = 0
				' Shaft types map to image indexes by ID minus one, except 6, which uses image 2;
				' for example, ID 2 shows image 1. Hole types use their ID as image index, and the
				' other drop button falls back to its default: tag 3 for hole, or tag 1 with image
				' 0 for shaft.
				If (m_iIDComponent = 1 Or m_iIDComponent = 2 Or m_iIDComponent = 6) Then
					dropBtnOringShaft.Appearance.Image = m_iIDComponent - 1
					If (m_iIDComponent = 6) Then
						dropBtnOringShaft.Appearance.Image = 2
					End If
					dropBtnOringShaft.Tag = m_iIDComponent
					dropBtnOringHole.Tag = 3	'immagine di default del Hole
				Else
					dropBtnOringHole.Tag = m_iIDComponent
					dropBtnOringHole.Appearance.Image = m_iIDComponent
					dropBtnOringShaft.Tag = 1 'immagine di default del Shaft
					dropBtnOringShaft.Appearance.Image = 0
				End If
				If (Not m_bOnEdit) Then
					getSettings()
					' Called directly because the index restored in getSettings may equal the one
					' already selected, and then no change event fires. It rebuilds the code,
					' diameter and material combos for the current normative.
					ComboNormative_SelectedIndexChanged(Nothing, Nothing)

					' Automatic sizing is offered only when the placement carries a positive edge
					' diameter.
					If (Not m_cPlacement Is Nothing) Then
						If (Not m_bOnEdit And m_cPlacement.EdgeDiameter > 0) Then
							ToggleAuto.Visible = True
							searchMisuraAuto()
						End If
					End If
					' False means the initial build neither creates nor removes the hollow; that
					' happens on Apply.
					updateComponent(False)
				Else
					updateDialog()
				End If
			End If

			' Makes the shape the current scene selection, which dlgORings_Activated later
			' compares against.
			SelectShapeInScene(m_objShapePart)

			' Only a licensed insertion sends F10 to the host window at start, through
			' btnTriBall_Click.
			If (Not m_bLicenseExpired And Not m_bOnEdit) Then
				'abilita automaticamente il cambio del dialogo in base alla selezione di un elemento
				btnTriBall_Click(Nothing, Nothing)
			End If

			m_bOnInit = False
		Catch ex As Exception
			MessageBox.Show(My.Resources.MSG_INIT_ERROR, "IPROOrings", MessageBoxButtons.OK, MessageBoxIcon.Error)
			btnApply.Enabled = False
			btnOk.Enabled = False
			btnTriBall.Enabled = False
			Me.TabTypes.Enabled = False
		End Try
	End Sub

	''' <summary>
	''' Runs for Cancel, OK and the close box alike. In insertion mode (nothing applied yet, since
	''' Apply sets m_bOnEdit) the shape is deleted. In edit mode it is deleted only when hollow mode
	''' index 2 is selected. Afterwards focus returns to the host window and, unless the tri-ball
	''' toggle is on, the interactor is reset.
	''' </summary>
	Private Sub dlgORings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		Dim ObjAcpage As Object
		If (m_objShapePart Is Nothing) Then
			Exit Sub
		End If
		' The page is captured before any deletion because m_objShapePart is cleared below and the
		' focus step at the end still needs the page.
		ObjAcpage = m_objShapePart.application.activepage

		If (Not m_bOnEdit) Then
			' chiudi il dialogo durante il processo di inserimento:
			' elimina lo shape selezionato (è sicuramente un componente ICAO)
			If (Not m_objShapePart Is Nothing) Then
				Try
					Dim scn As New ICAOCommon.SceneUtils
					scn.DeleteShape(m_objShapePart)
					scn = Nothing

					m_cCompToEdit = Nothing
					m_cPlacement = Nothing
					m_objShapePart = Nothing
					m_cIZElement = Nothing

					ResetInteractor(ObjAcpage)
				Catch ex As Exception

				End Try
			End If
		Else 'se siamo in edit e chiudo il dialogo è perchè voglio cancellare il componente
			' Index 2 exists only when the dialog was opened for insertion, so reaching it here
			' means Apply or OK already ran and set m_bOnEdit. The shape is then deleted on close,
			' after Apply built the hollow.
			If (ComboHollowMode.SelectedIndex = 2) Then
				Dim scn As New ICAOCommon.SceneUtils
				scn.DeleteShape(m_objShapePart)
				scn = Nothing
				m_cCompToEdit = Nothing
				m_cPlacement = Nothing
				m_objShapePart = Nothing
				m_cIZElement = Nothing

				ResetInteractor(ObjAcpage)
			End If
		End If

		Try
			Dim lhWnd As Integer
			' Errors while restoring focus are swallowed so that closing always completes.
			lhWnd = CInt(ObjAcpage.application.HWND)
			apiSetFocus(lhWnd)
			If (Not ToggleTriBall.Checked) Then
				'ripristina l'interattore unicamente se la triball e` disattivata
				ResetInteractor(ObjAcpage)
			End If
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Runs on activation and on every mouse entry, keeping the scene selection on m_objShapePart.
	''' In edit mode, selecting a different O-ring in the scene switches the dialog to it; selecting
	''' anything else puts the selection back. If reselecting throws, the dialog closes.
	''' </summary>
	Private Sub dlgORings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated,
		MyBase.MouseEnter
		Dim ObjAcpage As Object
		Dim selItem As Object

		' Without a shape there is nothing to keep selected.
		If (m_objShapePart Is Nothing) Then
			' bisogna proprio uscire, oppure notificare un messaggio di errore e chiudere il dialogo...
			Exit Sub
		End If

		ObjAcpage = m_objShapePart.application.activepage

		If (m_bOnEdit) Then	'lavorando in Edit:siamo qui se siamo chiamati da dlgBarBolts e dobbiamo essere Modali
			' The host selection collection is read from index 1, the first selected part.
			If ObjAcpage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectPart).Count > 0 Then
				selItem = ObjAcpage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectPart).Item(1)
				If selItem Is m_objShapePart Then	'è lo stesso elemento?
				Else
					If (isAnIronPROOring(selItem)) Then ' è un altro componente dello stesso tipo?
						m_objShapePart = selItem
						m_cCompToEdit = Nothing 'ripulisci...stai editando un componente diverso!
						' A fresh Oring is read from the newly selected shape, so the values
						' shown, and later compared in GetUpdateMode, belong to that component.
						m_cCompToEdit = New Oring(m_objShapePart)	'carica i dati del bullone di prima
						updateDialog()

					Else	'non è lo stesso, è un altro elemento, ma non è del tipo iniziale (non lo gestiamo)
						Try
							SelectShapeInScene(m_objShapePart)
						Catch ex As Exception
							Me.Close()
						End Try
					End If
				End If
			Else	'elemento non selezionato
				Try
					SelectShapeInScene(m_objShapePart)
				Catch ex As Exception
					Me.Close()
				End Try
			End If
		Else	'lavorando non in Edit
			Try
				' When inserting, any selection other than the dialog's own shape, including none,
				' is replaced by that shape.
				If ObjAcpage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectPart).Count = 0 Then
					SelectShapeInScene(m_objShapePart)
				Else
					If ObjAcpage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectPart).Item(1) Is m_objShapePart Then	'è lo stesso elemento?
					Else
						SelectShapeInScene(m_objShapePart)
					End If
				End If
			Catch ex As Exception
				Me.Close()
			End Try
		End If
	End Sub
	''' <summary>
	''' Persisted at every change rather than only on Apply; dlgORings_Load reads it back with a
	''' non-zero test.
	''' </summary>
	Private Sub ToggleTriBall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
		SaveSetting("IronPROXT-ORings", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
	End Sub

	''' <summary>
	''' Option buttons inside the two drop-down buttons; each Tag holds a component type ID.
	''' Created() filters events raised while the form is still being built, and only the newly
	''' checked button acts. The choice is copied onto the matching drop button (image and tag), and
	''' the normative list is refilled for the new type.
	''' </summary>
	Private Sub OptORing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptOring4.CheckedChanged, OptOring3.CheckedChanged,
	OptOring2.CheckedChanged, OptOring1.CheckedChanged, OptOring5.CheckedChanged, OptOring6.CheckedChanged
		Dim btn As RadioButton
		btn = CType(sender, RadioButton)

		If (btn.Created()) Then
			If (btn.Checked) Then
				m_iIDComponent = CInt(Val(btn.Tag))
				If (m_iIDComponent = 1 Or m_iIDComponent = 2 Or m_iIDComponent = 6) Then
					dropBtnOringShaft.Appearance.Image = btn.Image
					dropBtnOringShaft.Tag = btn.Tag
				Else
					dropBtnOringHole.Appearance.Image = btn.Image
					dropBtnOringHole.Tag = btn.Tag
				End If
				'ripulisce il combo etc
				Call populateComboNormative()
				' m_cPlacement is read only in insertion mode, where the caller supplied it. Types
				' 1 to 4 show the auto toggle when an edge diameter exists; types 5 and 6 hide and
				' clear it.
				If (Not m_bOnEdit) Then
					Select Case m_iIDComponent
						Case 1, 2, 3, 4
							If (m_cPlacement.EdgeDiameter > 0) Then			'se esiste il diametro dell'edge circolare
								ToggleAuto.Visible = True
							End If
						Case 5, 6
							ToggleAuto.Visible = False
							ToggleAuto.Checked = False
					End Select
				End If
				' Both drop-downs are closed, whichever one held the button.
				dropBtnOringShaft.CloseUp()
				dropBtnOringHole.CloseUp()
			End If
		End If
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' The version text joins Major, Minor and Revision with dots and leaves out Build.
	''' m_cIZElement must already be set, which updateComponent and updateDialog do.
	''' </summary>
	Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
		Dim licMan As IPROMain.IPROLic
		licMan = New IPROMain.IPROLic(m_cIZElement.Application)
		licMan.showInformations(GetAppFolder() & "\IronPROXT.lic",
							  My.Application.Info.Title,
							  CStr(My.Application.Info.Version.Major) &
							  "." & CStr(My.Application.Info.Version.Minor) &
							  "." & CStr(My.Application.Info.Version.Revision))
		licMan = Nothing
	End Sub

	''' <summary>
	''' Changing the norm changes the data folder, so the normative list is rebuilt. The status
	''' tooltip shows the folder plus the INI file name, which StatusLabel_Click opens.
	''' </summary>
	Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged
		m_iIDNorma = ComboNorma.SelectedIndex

		'aggiorna le norme
		populateComboNormative()

		Dim szCS, szCI As String

		szCS = GetLibraryDataFolder(m_iIDNorma)
		If (Not szCS.EndsWith("\")) Then
			szCS = szCS & "\"
		End If

		' Index 0 here gives the same file as populateComboNormative, because m_iIDFamily stays 0.
		szCI = GetLibraryINIFile(0)

		StatusLabel.ToolTipText = szCS & szCI
	End Sub
	''' <summary>
	''' Central cascade: codes, shaft diameters and materials are refilled from the selected
	''' normative's files. Changing the shaft diameter also fills the torus list and resyncs the
	''' code through ComboDiamShaft_SelectedIndexChanged. This handler needs a NormativeData
	''' selected in ComboNormative, because its Description and file names are read unconditionally.
	''' </summary>
	Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
		populateComboCode()
		'aggiorna la configurazione
		populateComboShaftDiameter()
		'aggiorna la configurazione
		populateComboMaterial()
		Dim oNormativeData As NormativeData
		oNormativeData = ComboNormative.SelectedItem
		StatusLabel.Text = oNormativeData.Description

		' Reruns the size search against the new data file when automatic sizing is active.
		If (ToggleAuto.Visible And ToggleAuto.Checked) Then
			searchMisuraAuto()
		End If

		'costruisce il path completo ma lo visualizza solo dopo averlo convalidato
		Try
			' The dimension-file path is only stored in the tooltip; any failure while building it
			' is ignored, so the status text set above stays.
			Dim szCS, szCF, szCFD As String
			szCS = GetLibraryDataFolder(m_iIDNorma)
			If (Not szCS.EndsWith("\")) Then
				szCS = szCS & "\"
			End If
			szCF = GetLibraryCompFolder(m_iIDFamily)
			szCFD = szCS & szCF & oNormativeData.FileDim
			StatusLabelDatFile.ToolTipText = szCFD
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Opens the dimension file in Notepad. The runas verb asks for elevated rights, and a refused
	''' prompt or any other start failure is ignored.
	''' </summary>
	Private Sub StatusLabelDatFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusLabelDatFile.Click
		If (My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText)) Then
			Try
				Dim oStartInfo As New System.Diagnostics.ProcessStartInfo("notepad.exe")
				oStartInfo.Arguments = StatusLabelDatFile.ToolTipText
				oStartInfo.Verb = "runas"
				System.Diagnostics.Process.Start(oStartInfo)
			Catch ex As Exception

			End Try
		End If
	End Sub

	''' <summary>
	''' Works like the data-file label, but for the library INI file of the current norm.
	''' </summary>
	Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
		Dim szCS, szCI As String

		szCS = ""
		szCS = GetLibraryDataFolder(m_iIDNorma)
		If (Not szCS.EndsWith("\")) Then
			szCS = szCS & "\"
		End If

		szCI = GetLibraryINIFile(0)

		If (My.Computer.FileSystem.FileExists(szCS & szCI)) Then
			Try
				Dim oStartInfo As New System.Diagnostics.ProcessStartInfo("notepad.exe")
				oStartInfo.Arguments = szCS & szCI
				oStartInfo.Verb = "runas"
				System.Diagnostics.Process.Start(oStartInfo)
			Catch ex As Exception

			End Try
		End If
	End Sub

	''' <summary>
	''' The shaft diameter drives the torus list. Afterwards the code matching the shaft and torus
	''' pair is selected without letting ComboCode drive the diameters back.
	''' </summary>
	Private Sub ComboDiamShaft_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDiamShaft.SelectedIndexChanged
		populateComboTorusDiameter()
		Dim strCode As String

		strCode = GetCodeValue()
		SyncComboCode(strCode)
	End Sub

	''' <summary>
	''' Skipped while SyncComboCode is running.
	''' </summary>
	Private Sub ComboDiamTorus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboDiamTorus.SelectedIndexChanged
		If (Not m_bDontUpdateDialog) Then
			Dim strCode As String
			strCode = GetCodeValue()
			SyncComboCode(strCode)
		End If
	End Sub

	''' <summary>
	''' When the user picks a code, the dimension file is searched for its shaft and torus
	''' diameters, and those are selected if present in the lists. Selecting the shaft refills the
	''' torus list first, so the torus lookup comes after it. Picking a code always turns automatic
	''' sizing off.
	''' </summary>
	Private Sub ComboCode_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboCode.SelectedIndexChanged
		If (Not m_bDontUpdateDialog) Then
			Dim strCode As String = ComboCode.SelectedItem
			If (Not strCode = "") Then
				Dim strCF, strCFD As String
				Dim diamS, diamT As String
				Dim norma As NormativeData
				diamS = ""
				diamT = ""
				strCF = GetLibraryDataFolder(m_iIDNorma)
				strCFD = GetLibraryCompFolder(m_iIDFamily)

				If (Not strCF.EndsWith("\")) Then
					strCF = strCF & "\"
				End If

				' The leading backslash is removed because the folder already ends in one;
				' otherwise the joined path would contain a double separator.
				If (strCFD.StartsWith("\")) Then
					strCFD = strCFD.Substring(1)
				End If
				norma = ComboNormative.SelectedItem

				strCFD = strCF & strCFD & norma.FileDim
				If (DataUtils.FindDiametersUsingCode(strCFD, strCode, diamS, diamT)) Then

					Dim iIndex As Integer

					iIndex = ComboDiamShaft.FindStringExact(diamS)
					If (Not iIndex < 0) Then
						ComboDiamShaft.SelectedIndex = iIndex
						iIndex = ComboDiamTorus.FindStringExact(diamT)
						If (Not iIndex < 0) Then
							ComboDiamTorus.SelectedIndex = iIndex
						End If
					End If
				End If
				' If the toggle was on, unchecking it re-enables the shaft combo through
				' ToggleAuto_CheckedChanged.
				ToggleAuto.Checked = False
			End If
		End If
	End Sub
	Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
		txtBOMPrefix.Enabled = TogglePNPrefix.Checked
	End Sub
	''' <summary>
	''' Modes: 0 makes both description and part number automatic (greyed), 1 lets both be typed, 2
	''' lets only the description be typed, and 3 lets only the part number be typed.
	''' </summary>
	Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
		If (ComboPNMode.SelectedIndex = 0) Then	'descrizione e PN automatici
			txtDescr.Enabled = False
			txtPN.Enabled = False
			txtDescr.BackColor = Color.WhiteSmoke
			txtPN.BackColor = Color.WhiteSmoke
		ElseIf (ComboPNMode.SelectedIndex = 1) Then
			txtDescr.Enabled = True
			txtPN.Enabled = True
			txtDescr.BackColor = Color.White
			txtPN.BackColor = Color.White
		ElseIf (ComboPNMode.SelectedIndex = 2) Then
			txtDescr.Enabled = True
			txtPN.Enabled = False
			txtDescr.BackColor = Color.White
			txtPN.BackColor = Color.WhiteSmoke
		ElseIf (ComboPNMode.SelectedIndex = 3) Then
			txtDescr.Enabled = False
			txtPN.Enabled = True
			txtDescr.BackColor = Color.WhiteSmoke
			txtPN.BackColor = Color.White
		End If
	End Sub

	''' <summary>
	''' Checking runs the size search, which disables the shaft combo on success; unchecking gives
	''' manual choice back.
	''' </summary>
	Private Sub ToggleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged
		If (ToggleAuto.Checked) Then
			searchMisuraAuto()
		Else
			ComboDiamShaft.Enabled = True
		End If
	End Sub

	''' <summary>
	''' Index 2 shows the shape with the preview surface; indexes 0 and 1 use the normal surface.
	''' </summary>
	Private Sub ComboHollowMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHollowMode.SelectedIndexChanged
		If (ComboHollowMode.SelectedIndex = 0) Then
			Utils.SetSurfaceNormal(m_objShapePart)
		ElseIf (ComboHollowMode.SelectedIndex = 2) Then
			Utils.SetSurfacePreview(m_objShapePart)
		Else
			Utils.SetSurfaceNormal(m_objShapePart)
		End If
	End Sub

	''' <summary>
	''' Apply runs first, so m_bOnEdit is already true before Close, and FormClosing keeps the
	''' shape.
	''' </summary>
	Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
		Call btnApply_Click(btnApply, New EventArgs)
		Me.Close()
	End Sub

	''' <summary>
	''' After the first apply the dialog behaves as an edit, so later applies update the same shape.
	''' Settings, including the window position, are saved on every apply.
	''' </summary>
	Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
		Call updateComponent(True)
		m_bOnEdit = True
		saveSettings()
	End Sub

	''' <summary>
	''' The combo's Tag holds the grid cell it edits; the handler does nothing during load or when
	''' no cell is attached.
	''' </summary>
	Private Sub ComboCustomValues_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
		Dim GridElement As DataGridViewCell

		If (m_bOnInit) Then
			Exit Sub
		End If
		GridElement = ComboCustomValues.Tag
		If (Not GridElement Is Nothing) Then
			GridElement.Value = ComboCustomValues.Text
		End If
	End Sub

	Private Sub ComboCustomTitles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
		Dim GridElement As DataGridViewCell

		If (m_bOnInit) Then
			Exit Sub
		End If
		GridElement = ComboCustomTitles.Tag
		If (Not GridElement Is Nothing) Then
			GridElement.Value = ComboCustomTitles.Text
		End If
	End Sub

	Private Sub GridCustomData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCustom.Leave
		GridCustom.ClearSelection()
	End Sub

	Private Sub GridCustomData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustom.CellEnter

	End Sub

	''' <summary>
	''' Gives focus to the host window and posts a WM_KEYDOWN for F10 to it. PostMessage queues the
	''' key and returns without waiting for it to be handled.
	''' </summary>
	Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
		Dim lhWnd As Integer
		lhWnd = m_objShapePart.application.HWND
		apiSetFocus(lhWnd)
		'simulate F10
		apiPostMessage(lhWnd, WM_KEYDOWN, Keys.F10, "")
	End Sub
#Region "Setup"
	''' <summary>
	''' Two columns (name, value) with a fixed 25 rows that users cannot add to. updateDialog writes
	''' custom data by row index into these rows.
	''' </summary>
	Private Sub initGridCustom()
		With Me.GridCustom
			.ColumnCount = 2
			.Columns(0).DefaultCellStyle.BackColor = Color.WhiteSmoke
			.ColumnHeadersVisible = True
			.RowHeadersVisible = False
			.AllowUserToOrderColumns = False
			.AllowUserToResizeColumns = False
			.AllowUserToResizeRows = False
			.AllowUserToAddRows = False
			.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
			.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
			.SelectionMode = DataGridViewSelectionMode.CellSelect
			'si assicura che le righe presenti siano 25
			.Rows.Clear()
			.Rows.Add(25)
			.Columns.Item(0).Name = My.Resources.CUSTOM_NAME
			.Columns.Item(1).Name = My.Resources.CUSTOM_VALUE
			.ClearSelection()
			.Refresh()
		End With
		On Error GoTo 0
	End Sub
#End Region
#Region "Data Population and Retrieval"
	''' <summary>
	''' The path is the data folder plus the family's INI file. DataUtils fills the combo with the
	''' entries for m_iIDComponent and the first is selected, which raises
	''' ComboNormative_SelectedIndexChanged when the selection changes.
	''' </summary>
	Private Sub populateComboNormative()
		Dim strCF, strCP As String

		strCF = GetLibraryDataFolder(m_iIDNorma)
		strCP = GetLibraryINIFile(m_iIDFamily)
		If (Not strCF.EndsWith("\")) Then
			strCF = strCF & "\"
		End If
		strCP = strCF & strCP
		If (DataUtils.populateComboNormative(strCP, m_iIDComponent, ComboNormative)) Then
			ComboNormative.SelectedIndex = 0
		End If
	End Sub
	''' <summary>
	''' Remembers the current shaft diameter and, after refilling, reselects the first entry
	''' beginning with that text (FindString is a prefix match), falling back to the first entry.
	''' For example, a previous value of 10 with a new list 8, 10, 12 gives index 1.
	''' </summary>
	Private Sub populateComboShaftDiameter()
		Dim szCF As String = ""
		Dim szCS As String = ""
		Dim szOldDiam As String = ""
		Dim szCFD As String = ""

		szCF = GetLibraryDataFolder(m_iIDNorma)
		szCS = GetLibraryCompFolder(m_iIDFamily)
		If (Not szCF.EndsWith("\")) Then
			szCF = szCF & "\"
		End If
		If (szCS.StartsWith("\")) Then
			szCS = szCS.Substring(1)
		End If

		Dim oNormativeData As NormativeData
		oNormativeData = ComboNormative.SelectedItem
		szCFD = szCF & szCS & oNormativeData.FileDim

    If (ComboDiamShaft.SelectedItem IsNot Nothing) Then
      szOldDiam = ComboDiamShaft.SelectedItem.ToString
    End If
		If (DataUtils.populateComboShaftDiameter(szCFD, ComboDiamShaft)) Then
			If (szOldDiam <> "") Then
				Dim iIndex As Integer
				iIndex = ComboDiamShaft.FindString(szOldDiam)
				If (Not iIndex < 0) Then
					ComboDiamShaft.SelectedIndex = iIndex
				Else
					ComboDiamShaft.SelectedIndex = 0
				End If
			Else
				ComboDiamShaft.SelectedIndex = 0
			End If
		End If
	End Sub
	''' <summary>
	''' Refills the code list from the dimension file and leaves the selection as DataUtils sets it.
	''' </summary>
	Private Sub populateComboCode()
    Dim szCF As String = ""
    Dim szCS As String = ""
    Dim szCFD As String = ""

    szCF = GetLibraryDataFolder(m_iIDNorma)
    szCS = GetLibraryCompFolder(m_iIDFamily)
    If (Not szCF.EndsWith("\")) Then
      szCF = szCF & "\"
    End If
    If (szCS.StartsWith("\")) Then
      szCS = szCS.Substring(1)
    End If

    Dim oNormativeData As NormativeData
    oNormativeData = ComboNormative.SelectedItem
    szCFD = szCF & szCS & oNormativeData.FileDim

    If (DataUtils.populateComboCode(szCFD, ComboCode)) Then
		End If
	End Sub
	''' <summary>
	''' Materials come from the material folder, not the norm folder, using the normative's material
	''' file. A match at index 0 falls to the else branch, which also selects 0, so the outcome is
	''' the same.
	''' </summary>
	Private Sub populateComboMaterial()
		Dim szCFD, szCFM As String
		Dim szOldMaterial As String = CStr(ComboMaterial.SelectedItem)
		szCFM = GetMaterialFolder()
		If (Not szCFM.EndsWith("\")) Then
			szCFM = szCFM & "\"
		End If
		Dim oNormativeData As NormativeData
		oNormativeData = ComboNormative.SelectedItem
		szCFD = szCFM & oNormativeData.FileMat

		If (DataUtils.populateComboMaterial(szCFD, ComboMaterial)) Then
			If (szOldMaterial <> "") Then
				Dim iIndex As Integer
				iIndex = ComboMaterial.FindString(szOldMaterial)
				If (iIndex > 0) Then
					ComboMaterial.SelectedIndex = iIndex
				Else
					ComboMaterial.SelectedIndex = 0
				End If
			Else
				ComboMaterial.SelectedIndex = 0
			End If
		End If
	End Sub
	''' <summary>
	''' The torus list depends on the selected shaft diameter; the previous torus choice is kept
	''' when an entry beginning with the same text exists.
	''' </summary>
	Private Sub populateComboTorusDiameter()
    Dim szCF As String = ""
    Dim szCS As String = ""
    Dim szOldDiam As String = ""
    Dim szCFD As String = ""

		szCF = GetLibraryDataFolder(m_iIDNorma)
		szCS = GetLibraryCompFolder(m_iIDFamily)
		If (Not szCF.EndsWith("\")) Then
			szCF = szCF & "\"
		End If
		If (szCS.StartsWith("\")) Then
			szCS = szCS.Substring(1)
		End If

		Dim oNormativeData As NormativeData
		oNormativeData = ComboNormative.SelectedItem
		szCFD = szCF & szCS & oNormativeData.FileDim

    If (ComboDiamTorus.SelectedItem IsNot Nothing) Then
      szOldDiam = ComboDiamTorus.SelectedItem.ToString
    End If
		If (DataUtils.populateComboTorusDiameter(szCFD, CStr(ComboDiamShaft.SelectedItem), ComboDiamTorus)) Then
			If (szOldDiam <> "") Then
				Dim iIndex As Integer
				iIndex = ComboDiamTorus.FindString(szOldDiam)
				If (Not iIndex < 0) Then
					ComboDiamTorus.SelectedIndex = iIndex
				Else
					ComboDiamTorus.SelectedIndex = 0
				End If
			Else
				ComboDiamTorus.SelectedIndex = 0
			End If
		End If
	End Sub

	''' <summary>
	''' Looks up the code for the current shaft and torus diameters; the torus combo index is passed
	''' to DataUtils as well.
	''' </summary>
	Private Function GetCodeValue() As String
		Dim szCF As String
		Dim szCS As String
		Dim szCFD As String

		szCF = GetLibraryDataFolder(m_iIDNorma)
		szCS = GetLibraryCompFolder(m_iIDFamily)
		If (Not szCF.EndsWith("\")) Then
			szCF = szCF & "\"
		End If
		If (szCS.StartsWith("\")) Then
			szCS = szCS.Substring(1)
		End If
		'aggiorna i dati sul Misura mediante una Query su un file 
		Dim oNormativeData As NormativeData
		oNormativeData = CType(ComboNormative.SelectedItem, NormativeData)
		szCFD = szCF & szCS & oNormativeData.FileDim
		Return DataUtils.FindCodeUsingDiameters(szCFD, CStr(ComboDiamShaft.SelectedItem), CStr(ComboDiamTorus.SelectedItem), ComboDiamTorus.SelectedIndex)
	End Function

	''' <summary>
	''' On success the found diameter is selected and the shaft combo is locked. On failure the
	''' first diameter is selected, the combo is unlocked and the toggle is cleared.
	''' </summary>
	Private Sub searchMisuraAuto()
		If (getMisuraAuto(True)) Then
			ComboDiamShaft.Enabled = False
			ToggleAuto.Checked = True
		Else
			ComboDiamShaft.SelectedIndex = 0
			ComboDiamShaft.Enabled = True
			ToggleAuto.Checked = False
		End If
	End Sub

	''' <summary>
	''' Converts the placement's edge diameter from page units to the data file's unit and rounds it
	''' to 5 decimals, so a result like 24.99999999 is looked up as 25. DataUtils then returns a
	''' matching shaft diameter, with bMode passed through. The search succeeds only if that text is
	''' an exact entry in ComboDiamShaft.
	''' </summary>
	Private Function getMisuraAuto(ByVal bMode As Boolean) As Boolean
		Dim szCF As String
		Dim szCS As String
		Dim szCFD As String
		Dim dbVal As Double
		Dim strVal As String

		szCF = GetLibraryDataFolder(m_iIDNorma)
		szCS = GetLibraryCompFolder(m_iIDFamily)
		If (Not szCF.EndsWith("\")) Then
			szCF = szCF & "\"
		End If
		If (szCS.StartsWith("\")) Then
			szCS = szCS.Substring(1)
		End If

		'aggiorna i dati sul Misura mediante una Query su un file 
		Dim oNormativeData As NormativeData
		oNormativeData = CType(ComboNormative.SelectedItem, NormativeData)
		szCFD = szCF & szCS & oNormativeData.FileDim
		Dim unitORM As ICAOCommon.UnitUtils.ICUnit
		unitORM = DataUtils.GetUnitOfMeasure(szCFD)

		getMisuraAuto = False
		dbVal = ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, unitORM)
		dbVal = Math.Round(dbVal, 5)
		strVal = DataUtils.FindShaftDiameter(szCFD, dbVal, bMode)
		If (Not strVal = "") Then
			Dim iIndex As Integer
			iIndex = ComboDiamShaft.FindStringExact(strVal)
			If (Not iIndex < 0) Then
				ComboDiamShaft.SelectedIndex = iIndex
				getMisuraAuto = True
			End If
		End If
	End Function

	''' <summary>
	''' Restores the last used options from the VB settings store. Each index assignment fires its
	''' combo handler, so the order norm, normative, shaft, torus, material follows the data
	''' dependencies. Any error, for example a saved index beyond a shorter list, silently stops the
	''' restore at that point.
	''' </summary>
	Private Sub getSettings()
		Try
			ComboNorma.SelectedIndex = CInt(Val(GetSetting("IronPROXT-ORings", "ORings", "Norme", CStr(0))))
			m_iIDComponent = CInt(GetSetting("IronPROXT-ORings", "ORings", "ComponentAct", "1"))
			' With m_bIsOnSolidEdge set, only shaft types 1, 2 and 6 are kept and anything else
			' becomes 1. Without it, only hole types 3, 4 and 5 are kept and anything else becomes
			' 4.
			If (m_bIsOnSolidEdge) Then
				If (m_iIDComponent = 1 Or m_iIDComponent = 2 Or m_iIDComponent = 6) Then
					dropBtnOringShaft.Appearance.Image = m_iIDComponent - 1
					If (m_iIDComponent = 6) Then
						dropBtnOringShaft.Appearance.Image = 2
					End If
					dropBtnOringShaft.Tag = m_iIDComponent
					dropBtnOringHole.Tag = 3
					dropBtnOringHole.Appearance.Image = 3
				Else
					m_iIDComponent = 1
					dropBtnOringShaft.Appearance.Image = 0
					dropBtnOringShaft.Tag = m_iIDComponent
					dropBtnOringHole.Tag = 3
					dropBtnOringHole.Appearance.Image = 3
				End If
			Else
				If (m_iIDComponent = 3 Or m_iIDComponent = 4 Or m_iIDComponent = 5) Then
					dropBtnOringHole.Appearance.Image = m_iIDComponent
					dropBtnOringHole.Tag = m_iIDComponent
					dropBtnOringShaft.Appearance.Image = 0
					dropBtnOringShaft.Tag = 1
				Else
					m_iIDComponent = 4
					dropBtnOringHole.Tag = m_iIDComponent
					dropBtnOringHole.Appearance.Image = m_iIDComponent
					dropBtnOringShaft.Appearance.Image = 0
					dropBtnOringShaft.Tag = 1
				End If
			End If
			' Rebuilt here because selecting the norm above filled the list for the type that was
			' current before the restore.
			populateComboNormative()
			ComboNormative.SelectedIndex = CInt(Val(GetSetting("IronPROXT-ORings", "ORings", "IDNormative", CStr(0))))
			ComboDiamShaft.SelectedIndex = CInt(Val(GetSetting("IronPROXT-ORings", "ORings", "IDShaftDiam", CStr(0))))
			ComboDiamTorus.SelectedIndex = CInt(Val(GetSetting("IronPROXT-ORings", "ORings", "IDTorusDiam", CStr(0))))
			ComboMaterial.SelectedIndex = CInt(Val(GetSetting("IronPROXT-ORings", "ORings", "IDMaterial", CStr(0))))
      ' Without a licence the groove and the automatic part number stay off (set on load).
      If Not m_bLicenseExpired Then ComboHollowMode.SelectedIndex = CInt(Val(GetSetting("IronPROXT-ORings", "ORings", "IDHollowMode", CStr(0))))
      TogglePNPrefix.Checked = Val(GetSetting("IronPROXT-ORings", "ORings", "AddPrefix", CStr(0))) <> 0
			'inizialmente true
			ToggleBOM.Checked = Val(GetSetting("IronPROXT-ORings", "ORings", "AddToBOM", CStr(1))) <> 0
			If Not m_bLicenseExpired Then ComboPNMode.SelectedIndex = CInt(Val(GetSetting("IronPROXT-ORings", "ORings", "PNMode", CStr(0))))
			txtBOMPrefix.Text = GetSetting("IronPROXT-ORings", "ORings", "PNPrefix", "")
			ComboPartName.SelectedIndex = CInt(GetSetting("IronPROXT-ORings", "ORings", "PartNameMode", CStr(0)))
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Booleans are stored as CInt of the value, so a checked toggle is saved as -1; getSettings
	''' reads them back with a non-zero test.
	''' </summary>
	Private Sub saveSettings()
		Try
			SaveSetting("IronPROXT-ORings", "Dialog", "Top", CStr(Me.Top))
			SaveSetting("IronPROXT-ORings", "Dialog", "Left", CStr(Me.Left))
			'relative alla norma utlizzata
			SaveSetting("IronPROXT-ORings", "ORings", "Norme", CStr(ComboNorma.SelectedIndex))
			SaveSetting("IronPROXT-ORings", "ORings", "ComponentAct", CStr(m_iIDComponent))
			'relative alla configurazione
			SaveSetting("IronPROXT-ORings", "ORings", "IDNormative", CStr(ComboNormative.SelectedIndex))
			SaveSetting("IronPROXT-ORings", "ORings", "IDShaftDiam", CStr(ComboDiamShaft.SelectedIndex))
			SaveSetting("IronPROXT-ORings", "ORings", "IDTorusDiam", CStr(ComboDiamTorus.SelectedIndex))
			SaveSetting("IronPROXT-ORings", "ORings", "IDMaterial", CStr(ComboMaterial.SelectedIndex))
			SaveSetting("IronPROXT-ORings", "ORings", "IDHollowMode", CStr(ComboHollowMode.SelectedIndex))
			SaveSetting("IronPROXT-ORings", "ORings", "AddPrefix", CStr(CInt(TogglePNPrefix.Checked)))
			SaveSetting("IronPROXT-ORings", "ORings", "AddToBOM", CStr(CInt(ToggleBOM.Checked)))
			SaveSetting("IronPROXT-ORings", "ORings", "PNMode", CStr(ComboPNMode.SelectedIndex))
			SaveSetting("IronPROXT-ORings", "ORings", "PNPrefix", txtBOMPrefix.Text)
			SaveSetting("IronPROXT-ORings", "ORings", "PartNameMode", CStr(ComboPartName.SelectedIndex))
		Catch ex As Exception

		End Try
	End Sub

	'la funzione controlla se ci sono variazioni nei parametri del componente
	Private Function GetUpdateMode() As Integer
		' Returns 1 when geometry must be built or rebuilt, 2 when only part, BOM or custom data
		' differ, and 0 when the controls match m_cCompToEdit. A missing shape always gives 1.
		If m_objShapePart Is Nothing Then
			Return 1
		End If

		' If the active tab's drop button carries a positive type other than the current one, the
		' type is updated here as a side effect and a rebuild is requested.
		If (TabTypes.Tabs(0).Selected) Then
			'Tab Shaft Oring
			If m_iIDComponent <> Val(dropBtnOringShaft.Tag) Then
				If Val(dropBtnOringShaft.Tag) > 0 Then
					'e` cambiata la types row attiva
					m_iIDComponent = CInt(Val(dropBtnOringShaft.Tag))
					Return 1
				End If
			End If
		Else
			'Tab Hole Oring
			If m_iIDComponent <> Val(dropBtnOringHole.Tag) Then
				If Val(dropBtnOringHole.Tag) > 0 Then
					'e` cambiata la types row attiva
					m_iIDComponent = CInt(Val(dropBtnOringHole.Tag))
					Return 1
				End If
			End If
		End If
		Dim oNormativeData As NormativeData
		Dim szFile As String
		oNormativeData = ComboNormative.SelectedItem
		szFile = oNormativeData.FileDim
		' Values that define geometry (norm, type, dimension file, code, normative name) give 1;
		' any difference found after them gives 2.
		If m_cCompToEdit Is Nothing Then
			Return 1
		End If
		If m_cCompToEdit.IDNormativa <> m_iIDNorma Then
			Return 1
		End If
		If m_cCompToEdit.IDTypeComponent <> m_iIDComponent Then
			Return 1
		End If
		'controlla se sono cambiati i dati di configurazione
		If m_cCompToEdit.FileData <> szFile Then
			Return 1
		End If
		'controlla se è cambiato qualche dato di configurazione...
		If m_cCompToEdit.Code <> ComboCode.SelectedItem Then
      Return 1
    End If
		If m_cCompToEdit.Normative <> oNormativeData.Name Then
			Return 1
		End If
		If m_cCompToEdit.FileMaterial <> oNormativeData.FileMat Then
			Return 2
		End If
		'viene creato, aggiornato, eliminato il fune del prefisso
		If m_cCompToEdit.AddPrefixTOPartNumber <> TogglePNPrefix.Checked Then
			Return 2
		End If
		'la flangia va aggiunta alla BOM?
		If m_cCompToEdit.AddToBOM <> ToggleBOM.Checked Then
			Return 2
		End If
		If m_cCompToEdit.PartNumberAuto <> ComboPNMode.SelectedIndex Then
			Return 2
		End If
		If m_cCompToEdit.PartNameMode <> ComboPartName.SelectedIndex Then
			Return 2
		End If
		If m_cCompToEdit.Material <> ComboMaterial.SelectedItem Then
			Return 2
		End If
		If m_cCompToEdit.PartNumber <> txtPN.Text Then
			Return 2
		End If
		If m_cCompToEdit.Description <> txtDescr.Text Then
			Return 2
		End If
		If m_cCompToEdit.PrefixPartNumber <> txtBOMPrefix.Text Then
			Return 2
		End If
		' With the 25-row grid and the 26-element array that updateComponent stores, nRow is 24
		' and all 25 rows are compared. If the grid holds more rows than the stored array, that
		' counts as a change.
		Dim arCustom() As tCustomData
		arCustom = CType(m_cCompToEdit.CustomData, tCustomData())
		If Not arCustom Is Nothing Then
			Dim i, nRow As Integer
			nRow = GridCustom.Rows.Count - 1
			If nRow >= arCustom.Length Then Return 2
			For i = 0 To nRow
				If (GridCustom.Rows.Item(i).Cells(0).Value <> arCustom(i).strTitle) Or
					(GridCustom.Rows.Item(i).Cells(1).Value <> arCustom(i).strValue) Then
					Return 2
				End If
			Next i
		End If
		' non è variato niente: esci immediatamente senza far nulla
		Return 0
	End Function

	' update del componente
	' la funzione aggiorna i dati, ma content l'operazione da fare, sulla base del 
	' risultato della funzione GetUpdateMode
	Private Sub updateComponent(ByVal bApplyHole As Boolean)
		Dim iMode As Integer
		' bApplyHole is false only for the initial build on load; Apply passes true, so the hollow
		' is created or removed to match ComboHollowMode. When nothing changed (mode 0), only that
		' hollow step runs.
		iMode = GetUpdateMode()
		If iMode = 0 Then
			' Non c'è nulla da far cambiare.
			If (bApplyHole) Then
				' (2013-07-02) Altrimenti non aveva effetto, per appplicare l'unlink
				If (Not m_cCompToEdit Is Nothing) Then
					If (ComboHollowMode.SelectedIndex > 0) Then
						m_cCompToEdit.CreateHollow(m_objShapePart)
					Else
						m_cCompToEdit.RemoveHollow(m_objShapePart)
					End If
				End If
			End If
			Exit Sub
		End If
		Dim oNormativeData As NormativeData
		Dim szFile As String
		oNormativeData = ComboNormative.SelectedItem
		szFile = oNormativeData.FileDim
		' A new Oring is created when none exists. Every control value is then copied into it
		' before deciding how to apply it to the scene.
		If (m_cCompToEdit Is Nothing) Then
			m_cCompToEdit = New Oring
		End If
		If (Not m_cCompToEdit Is Nothing) Then
			m_cCompToEdit.IDNormativa = m_iIDNorma
			m_cCompToEdit.IDTypeComponent = m_iIDComponent
			m_cCompToEdit.FileData = szFile
			m_cCompToEdit.FileMaterial = oNormativeData.FileMat
			m_cCompToEdit.Material = CStr(ComboMaterial.SelectedItem)
			'La densità viene ancora letta per compatibilità con la versione precedente
			Dim strMaterial As String
			strMaterial = GetMaterialFolder()
			If (Not strMaterial.EndsWith("\")) Then
				strMaterial = strMaterial & "\"
			End If
			Dim szMaterial As String = strMaterial & oNormativeData.FileMat
			m_cCompToEdit.Density = DataUtils.GetMaterialDensity(szMaterial, CStr(ComboMaterial.SelectedItem))
			m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked
			m_cCompToEdit.AddToBOM = ToggleBOM.Checked
			m_cCompToEdit.Code = CStr(ComboCode.SelectedItem)
			m_cCompToEdit.PartNumberAuto = ComboPNMode.SelectedIndex
			m_cCompToEdit.PartNameMode = ComboPartName.SelectedIndex
			m_cCompToEdit.Normative = oNormativeData.Name
			m_cCompToEdit.NormativeDescription = oNormativeData.Description
			m_cCompToEdit.PartNumber = txtPN.Text
			m_cCompToEdit.Description = txtDescr.Text
			m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text
			' Both branches take the ID from the shape; during an insertion the shape may not
			' exist yet, and then no ID is set here.
			If Not m_bOnEdit Then
				'inseriamo in un part nuovo
				If Not m_objShapePart Is Nothing Then
					m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
				End If
			Else
				' siamo in modifica di un pezzo esistente, e quindi da sempre lo stesso
				' ComponentID dell'elemento, e lo stesso valore di ComponentID
				m_cCompToEdit.CompUniqueID = GetUniqueIDOfComponent(m_objShapePart)
			End If
			' The array's upper bound is RowCount, so it has RowCount + 1 entries: 25 rows give
			' 26, and the last one stays empty.
			Dim arCustom(GridCustom.RowCount) As tCustomData
			If Not arCustom Is Nothing Then
				Dim i, nRow As Integer
				nRow = GridCustom.Rows.Count - 1
				For i = 0 To nRow
					arCustom(i).strTitle = CStr(GridCustom.Rows.Item(i).Cells(0).Value)
					arCustom(i).strValue = CStr(GridCustom.Rows.Item(i).Cells(1).Value)
				Next i
			End If
			m_cCompToEdit.CustomData = arCustom

			' Without a shape, a new one is created under the placement's parent and given the
			' placement's position and rotation. Otherwise mode 1 rebuilds the geometry in the
			' existing shape and mode 2 only rewrites part and BOM data.
			If (m_objShapePart Is Nothing) Then	'siamo in insert?
				' siamo in inserimento; crealo e mettilo nella scena
				m_objShapePart = m_cCompToEdit.Create(m_cPlacement.Parent)
				If (Not m_objShapePart Is Nothing) Then
					'posiziona il componente nella scena
					SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
					SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
				End If
			Else	'siamo in edit e dobbiamo aggiornare il pezzo come richiesto
				If iMode = 1 Then
					m_cCompToEdit.CreateInPart(m_objShapePart)
				Else
					m_cCompToEdit.setBOMInformations(m_objShapePart)
				End If
			End If
			If (bApplyHole) Then
				'rigenera il foro (in entrambi i casi)
				If (ComboHollowMode.SelectedIndex > 0) Then
					m_cCompToEdit.CreateHollow(m_objShapePart)
				Else
					m_cCompToEdit.RemoveHollow(m_objShapePart)
				End If
			End If
			' Riassegna alla variabile globale m_cIZElement che viene utilizzata poi per associarlo
			' agli assiemi (da gestire poi la deassegnazione e il riutilizzo a fine del programma).
			m_cIZElement = m_cCompToEdit.IZElementPart
			' The text boxes are refreshed from the component, so they show what it holds after
			' the update.
			txtDescr.Text = m_cCompToEdit.Description
			txtPN.Text = m_cCompToEdit.PartNumber

			arCustom = m_cCompToEdit.CustomData
			If Not arCustom Is Nothing Then
				Dim i, nRow As Integer
				nRow = arCustom.Length - 1
				For i = 0 To nRow
					' Only pairs with both title and value non-empty are written back; five rows
					' are appended when the index reaches the last grid row.
					If (arCustom(i).strTitle <> "") And (arCustom(i).strValue <> "") Then
						If (i >= GridCustom.RowCount - 1) Then
							GridCustom.Rows.Add(5)
						End If
						GridCustom.Rows.Item(i).Cells(0).Value = arCustom(i).strTitle
						GridCustom.Rows.Item(i).Cells(1).Value = arCustom(i).strValue
					End If
				Next i
			End If

			' The surface style follows the hollow mode, as in
			' ComboHollowMode_SelectedIndexChanged, and then the page is redrawn.
			If (ComboHollowMode.SelectedIndex = 2) Then
				Utils.SetSurfacePreview(m_objShapePart)
			Else
				Utils.SetSurfaceNormal(m_objShapePart)
			End If
			m_objShapePart.page.update()
		End If
	End Sub

	''' <summary>
	''' Fills every control from m_cCompToEdit. Selecting the normative triggers the cascade that
	''' refills codes, diameters and materials, so the code, diameters and material are matched only
	''' afterwards.
	''' </summary>
	Private Sub updateDialog()
		'setta i controls del tipo shaft/hole a seconda del tipo
		m_iIDComponent = m_cCompToEdit.IDTypeComponent
		m_iIDNorma = m_cCompToEdit.IDNormativa
		If (m_iIDComponent = 1 Or m_iIDComponent = 2 Or m_iIDComponent = 6) Then
			dropBtnOringShaft.Appearance.Image = m_iIDComponent - 1
			If (m_iIDComponent = 6) Then
				dropBtnOringShaft.Appearance.Image = 2
			End If
			dropBtnOringShaft.Tag = m_iIDComponent
			dropBtnOringHole.Tag = 3
			TabTypes.Tabs(0).Selected = True
		Else
			dropBtnOringShaft.Appearance.Image = 0
			dropBtnOringHole.Appearance.Image = m_iIDComponent
			dropBtnOringHole.Tag = m_iIDComponent
			dropBtnOringShaft.Tag = 1
			TabTypes.Tabs(1).Selected = True
		End If
		m_iIDComponent = m_cCompToEdit.IDTypeComponent

		populateComboNormative()

		Dim iIndex As Integer
		iIndex = ComboNormative.FindStringExact(m_cCompToEdit.Normative)
		If (Not iIndex < 0) Then
			ComboNormative.SelectedIndex = iIndex
		End If

		SyncComboCode(m_cCompToEdit.Code)

		' Diameters are Doubles. Replacing commas lets a value formatted as 2,5 under a
		' comma-decimal culture match the list entry 2.5.
		iIndex = ComboDiamShaft.FindString(m_cCompToEdit.ShaftDiameter.ToString.Replace(",", "."))
		If (Not iIndex < 0) Then
			ComboDiamShaft.SelectedIndex = iIndex
		End If
		iIndex = ComboDiamTorus.FindString(m_cCompToEdit.TorusDiameter.ToString.Replace(",", "."))
		If (Not iIndex < 0) Then
			ComboDiamTorus.SelectedIndex = iIndex
		End If

		iIndex = ComboMaterial.FindStringExact(m_cCompToEdit.Material)
		If (Not iIndex < 0) Then
			ComboMaterial.SelectedIndex = iIndex
		End If

		TogglePNPrefix.Checked = m_cCompToEdit.AddPrefixTOPartNumber
		ToggleBOM.Checked = m_cCompToEdit.AddToBOM
		ComboPNMode.SelectedIndex = m_cCompToEdit.PartNumberAuto
		txtBOMPrefix.Text = m_cCompToEdit.PrefixPartNumber
		txtDescr.Text = m_cCompToEdit.Description
		txtPN.Text = m_cCompToEdit.PartNumber

    m_cIZElement = m_cCompToEdit.IZElementPart
		ComboPartName.SelectedIndex = m_cCompToEdit.PartNameMode

    ' Rows are written by index into the existing grid rows, so the stored array must not exceed
    ' the rows that initGridCustom created.
    Dim arCustom() As tCustomData
    arCustom = m_cCompToEdit.CustomData
    If Not arCustom Is Nothing Then
      Dim i, nRow As Integer
      nRow = arCustom.Length - 1
      For i = 0 To nRow
        If (arCustom(i).strTitle <> "") And (arCustom(i).strValue <> "") Then
          GridCustom.Rows.Item(i).Cells(0).Value = arCustom(i).strTitle
          GridCustom.Rows.Item(i).Cells(1).Value = arCustom(i).strValue
        End If
      Next i
    End If
  End Sub

	''' <summary>
	''' Ignored during load and when the normative list is empty. Otherwise the type becomes the tag
	''' of the newly shown tab's drop button, and the normative list is refilled.
	''' </summary>
	Private Sub TabTypes_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles TabTypes.SelectedTabChanged
		If (ComboNormative.Items.Count = 0) Then
			'non ci sono componenti con gli stessi diametri nel precedente Type
			Exit Sub
		End If
		If (m_bOnInit) Then
			Exit Sub
		End If
		If TabTypes.Tabs(0).Selected Then
			m_iIDComponent = Val(dropBtnOringShaft.Tag)
		Else
			m_iIDComponent = Val(dropBtnOringHole.Tag)
		End If
		'aggiorna le norme
		populateComboNormative()
	End Sub
	''' <summary>
	''' Selects the given code if it is listed. The flag stops ComboCode_SelectedIndexChanged from
	''' looking the diameters back up, which would otherwise run the diameter handlers again.
	''' </summary>
	Private Sub SyncComboCode(ByVal strCode As String)
		Dim iIndex As Integer
		m_bDontUpdateDialog = True
		iIndex = ComboCode.FindStringExact(strCode)
		If (Not iIndex < 0) Then
			ComboCode.SelectedIndex = iIndex
		End If
		m_bDontUpdateDialog = False
	End Sub
#End Region

End Class
