' Lets the user pick a component type, standard, normative, measure, material and part-number
' options, then creates or updates a shape in the active scene through a Seeger object held in
' m_cCompToEdit. The caller sets the properties, then Load restores the last choices from the
' user's saved settings and fills the combos in a chain: ComboNorma feeds populateComboNormative,
' whose selection feeds the measure and material lists. Apply calls updateComponent, which asks
' GetUpdateMode whether to rebuild the geometry, rewrite only BOM data, or just add or remove the
' hollow. m_bOnEdit links the lifecycle: while it is False, closing deletes the inserted shape,
' and Apply sets it True so the shape survives. Activated keeps the scene selection on the shape
' being worked on.
Imports Infragistics.Win.UltraWinTabControl
Imports ICAOCommon
Imports IPROMain

''' <summary>
''' Six component IDs (1 to 6) are split over two tabs: odd IDs live on the first tab and its
''' dropBtnIxtaVanhaft button, even IDs on the second tab and dropBtnSeegerHole. Each button's Tag
''' remembers the last ID picked on that tab.
''' </summary>
Public Class dlgIxtavan

  ' form variables
  Private m_bOnEdit As Boolean
  ''' <summary>
  ''' True only while the Load handler runs. The custom title and value text handlers and the
  ''' tab-change handler return at once while it is set, so filling the controls does not write
  ''' cells or reload lists.
  ''' </summary>
  Private m_bOnInit As Boolean
  ' bt workdata
  Private m_iIDNorma As Integer
  ''' <summary>
  ''' Set to 0 on load and not changed anywhere else in this class. It selects the INI file and the
  ''' component sub-folder inside the library folder.
  ''' </summary>
  Private m_iIDFamily As Integer
  ''' <summary>
  ''' Component ID 1 to 6, taken from a radio button's Tag, a drop button's Tag, the saved settings
  ''' or the edited component. Odd and even values decide the tab and whether the chamfer toggle is
  ''' shown.
  ''' </summary>
  Private m_iIDComponent As Integer
  ''' <summary>
  ''' Supplies the page, edge diameter, parent, position and rotation used when a new shape is
  ''' inserted. Code that reads it checks it for Nothing or runs only after such a check.
  ''' </summary>
  Private m_cPlacement As Placement
  ''' <summary>
  ''' Late-bound scene shape. When inserting it stays Nothing until updateComponent creates it, and
  ''' Activated can replace it with another selected shape in edit mode.
  ''' </summary>
  Private m_objShapePart As Object
  ''' <summary>
  ''' Refreshed from IZElementPart after each updateComponent and updateDialog. btnInfo_Click uses
  ''' its Application.
  ''' </summary>
  Private m_cIZElement As interop.ICApiIronCAD.IZElement
  Private m_bLicenseExpired As Boolean
  Private m_bIsOnSolidEdge As Boolean
  Private m_cCompToEdit As Seeger

  ' Costanti Windows API
  Private Const WM_KEYDOWN As Integer = &H100
  Private Const WM_KEYUP As Integer = &H101
  ''' <summary>
  ''' Window handles are passed as Integer. The handle comes from the host application's HWND
  ''' property.
  ''' </summary>
  Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
  Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

  Sub New()
    ' Runs before InitializeComponent, so any language it selects is already active when the
    ' designer builds the controls.
    Utils.setActiveLanguage()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub

  '-------------
  'NOT ON STARTUP
  Public Property IDNormativa() As Integer
    Get
      ' Also overwritten when ComboNorma changes and by updateDialog, so after Load it reflects
      ' the combo rather than the value the caller set.
      IDNormativa = m_iIDNorma
    End Get
    Set(value As Integer)
      m_iIDNorma = value
    End Set
  End Property
  '
  'NOT ON STARTUP
  Public WriteOnly Property LicenseExpired() As Boolean
    Set(value As Boolean)
      ' Read only by Load and getSettings, so it must be set before the form is shown.
      m_bLicenseExpired = value
    End Set
  End Property
  '
  'NOT ON STARTUP
  'Read the edit mode
  'TRUE IF WE ARE ON EDITING A COMPONENT
  'FALSE IF WE ARE INSERTING A NEW COMPONENT
  Public Property OnEdit() As Boolean
    Get
      ' Load uses this value to pick between insert and edit set-up.
      OnEdit = m_bOnEdit
    End Get
    Set(ByVal value As Boolean)
      ' btnApply_Click also sets the field to True after the first apply, so FormClosing keeps the
      ' shape and GetUpdateMode compares against the applied component from then on.
      m_bOnEdit = value
    End Set
  End Property
  '
  'NOT ON STARTUP
  'Set the position object
  Public WriteOnly Property Placement() As Placement
    Set(ByVal value As Placement)
      ' Needed only when inserting. The shape is created under Placement.Parent and moved to its
      ' position and rotation.
      m_cPlacement = value
    End Set
  End Property
  '
  ' IPRO remote object to edit
  Public WriteOnly Property ComponentToEdit() As Object
    Set(ByVal value As Object)
      ' The field is typed Seeger, so the assignment converts the object at run time and fails if
      ' it is not a Seeger. In edit mode Load reads it without a Nothing check.
      m_cCompToEdit = value
    End Set
  End Property
  '
  ' part to edit
  Public WriteOnly Property PartToEdit() As Object
    Set(ByVal value As Object)
      ' In edit mode this is the existing shape. In insert mode leaving it Nothing makes
      ' GetUpdateMode return create, and updateComponent then builds the shape.
      m_objShapePart = value
    End Set
  End Property
  '
  'read if we are using under solidedge
  Public Property IsOnSolidEdge() As Boolean
    Get
      ' Chooses the default tab for a new insert (first tab when True) and, in getSettings, which
      ' tab to force when an edge diameter is known.
      Return m_bIsOnSolidEdge
    End Get
    Set(ByVal value As Boolean)
      m_bIsOnSolidEdge = value
    End Set
  End Property
  '
  '----------------------

  Private Sub dlgIxtavan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    ' Any exception during set-up shows an error and disables Apply, OK, TriBall and the tabs,
    ' leaving only Cancel usable.
    Try


      '------------ Populate combo custom titles ------
      DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)

      'get last used setting for trackball
      ToggleTriBall.Checked = Not Val(GetSetting("IronPROXT-Ixtavan", "Dialog", "TriBall", CStr(1))) = 0


      ' get the dialog position
      Me.Top = CInt(Val(GetSetting("IronPROXT-Ixtavan", "Dialog", "Top", CStr(Me.Top))))
      ' Coordinates are stored as text. Val reads them, and the current position is the default
      ' when nothing is stored yet.
      Me.Left = CInt(Val(GetSetting("IronPROXT-Ixtavan", "Dialog", "Left", CStr(Me.Left))))
      'adjust the position if needed
      If (Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right) Then
        ' Pulls a form that would open past the right edge of all monitors back on screen. For
        ' example, a stored Left of 5000 with a virtual screen ending at 3840 and a primary screen
        ' 1920 wide becomes 960.
        Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
      End If
      ' Same correction for the bottom edge, using half the primary screen height.
      If (Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom) Then
        Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
      End If
      ' VirtualScreen.X can be negative when a monitor sits left of the primary one, so the lower
      ' clamp uses it instead of 0.
      If (Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X) Then
        Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
      End If
      If (Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y) Then
        Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
      End If

      ' caption the components as shaft/hole
      TabTypes.Tabs(0).Text = My.Resources.SN_SHAFT
      ' Tab 0 carries the odd component IDs and tab 1 the even ones throughout this class.
      TabTypes.Tabs(1).Text = My.Resources.SN_HOLE
      ' Family 0 is used for every library path built later in this class.
      m_iIDFamily = 0
      ' Cleared again at the end of the Try block. If an exception is caught it stays True, and
      ' the guarded handlers keep returning early.
      m_bOnInit = True

      'add the custom data into the grid
      initGridCustom()
      'create the partnumber modes
      ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
      ' The item order is significant: index 0 automatic, 1 edits both fields, 2 description only,
      ' 3 part number only. ComboPNMode_SelectedIndexChanged relies on this, and the index is
      ' stored as PartNumberAuto and in the settings.
      ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
      ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
      ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
      ' Selecting index 0 runs the change handler, which greys out both text boxes.
      ComboPNMode.SelectedIndex = 0

      ' if license is expired hide the component addition option and set part num to edit
      If m_bLicenseExpired Then

        'put in front the sample message
        TabData.Visible = False
        ' The expired-license panel takes the place of the data tab.
        PanelLicExpired.Left = 0
        PanelLicExpired.Visible = True

        'set the manual part number mode
        ComboPNMode.SelectedIndex = 1 'manual mode

        'disable additional functions
        ComboHollowMode.Enabled = False
        btnTriBall.Enabled = False

        ' replace the program name
        Dim strProg As String = "IronPROXT"
        If Utils.IsICMechanical() Then
          strProg = "IronCAD-Mechanical"
        End If
        ' Replaces the %s placeholder in the designer text with the program name chosen above.
        lblLicExpired.Text = lblLicExpired.Text.Replace("%s", strProg)

      End If

      ' if on shape addition
      If Not m_bOnEdit Then

        ' Only insert mode gets the third entry, index 2, which shows the shape as a preview. With
        ' that entry selected, closing deletes the shape even after Apply has switched the form
        ' into edit mode.
        ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_NONE)
        ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ACTIVE)
        ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ONLYHOOLOW)
        ComboHollowMode.SelectedIndex = 0

        ' Default tab for a new insert. The resulting SelectedTabChanged does nothing because
        ' m_bOnInit is set.
        If m_bIsOnSolidEdge Then
          TabTypes.Tabs(0).Selected = True
        Else
          TabTypes.Tabs(1).Selected = True
        End If

      Else ' if on edit mode

        ' Edit mode offers only none and active, so the preview-only option cannot be chosen for
        ' an existing component.
        ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_NONE)
        ComboHollowMode.Items.Add(My.Resources.HOLLOW_MODE_ACTIVE)
        ' In edit mode m_cCompToEdit must already be set. An active hollow maps to index 1 and its
        ' chamfer flag is copied to the toggle.
        If m_cCompToEdit.IsHollowActive Then
          ComboHollowMode.SelectedIndex = 1
          ToggleChamfer.Checked = m_cCompToEdit.IsHollowChamfered
        Else
          ComboHollowMode.SelectedIndex = 0
        End If

      End If


      ' populate combo norme
      If DataUtils.populateComboNorme(ComboNorma) Then

        ' Selecting the first standard runs ComboNorma_SelectedIndexChanged, which sets m_iIDNorma
        ' to 0 and fills the normative list.
        ComboNorma.SelectedIndex = 0

        ' if the drawing mode is new
        If Not m_bOnEdit Then
          ' get the latest user's choises
          getSettings()
          ' Called directly because restoring the same normative index as before raises no event.
          ' This makes sure the measure and material lists match the selected normative.
          ComboNormative_SelectedIndexChanged(Nothing, Nothing)

          If Not m_cPlacement Is Nothing Then
            ' The automatic measure toggle appears only when the placement supplies a positive
            ' edge diameter. ComboNormative_SelectedIndexChanged relies on this before it calls
            ' searchMisuraAuto.
            If Not m_bOnEdit And m_cPlacement.EdgeDiameter > 0 Then
              ToggleAuto.Visible = True
              searchMisuraAuto()
            End If
          End If
          ' update component
          updateComponent(False)
        Else
          'if on edit mode update the shape and hole
          updateDialog()

        End If

      End If

      ' In insert mode the shape was just created by updateComponent(False), so this selects the
      ' new shape. In edit mode it selects the shape passed in.
      Utils.SelectShapeInScene(m_objShapePart)
      ' For a new insert with a valid license the trackball key is posted right away.
      If Not m_bLicenseExpired And Not m_bOnEdit Then
        btnTriBall_Click(Nothing, Nothing)
      End If

      ' Re-enables the handlers guarded by m_bOnInit now that the controls hold their start
      ' values.
      m_bOnInit = False

    Catch ex As Exception
      MessageBox.Show(My.Resources.MSG_INIT_ERROR, "IPROIxtavan", MessageBoxButtons.OK, MessageBoxIcon.Error)
      btnApply.Enabled = False
      btnOk.Enabled = False
      btnTriBall.Enabled = False
      TabTypes.Enabled = False
    End Try
  End Sub

  ''' <summary>
  ''' Removes an uncommitted shape when the dialog closes and hands focus back to the host window.
  ''' </summary>
  Private Sub dlgIxtavan_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    ' Nothing was created or passed in, so there is nothing to clean up or refocus.
    If m_objShapePart Is Nothing Then Exit Sub

    ' Taken before the shape reference is released, because the interactor reset and the window
    ' handle below both need the page.
    Dim objPage As Object = m_objShapePart.application.activepage

    ' m_bOnEdit is still False only when Apply and OK never ran (both set it via btnApply_Click),
    ' so the inserted shape is deleted as a cancel.
    If Not m_bOnEdit Then
      'cleanup on cancel  if needed
      If Not m_objShapePart Is Nothing Then

        ' Failures while deleting are ignored so the form can still close.
        Try
          Dim scene As New ICAOCommon.SceneUtils
          scene.DeleteShape(m_objShapePart)
          scene = Nothing

          ' release class variables
          m_cCompToEdit = Nothing
          m_cPlacement = Nothing
          m_objShapePart = Nothing
          m_cIZElement = Nothing
          Utils.ResetInteractor(objPage)
        Catch ex As Exception
        End Try

      End If
    Else
      ' Index 2 exists only when the dialog started in insert mode and Apply then set m_bOnEdit,
      ' so a preview-only shape is deleted on close.
      If ComboHollowMode.SelectedIndex = 2 Then
        Dim scene As New ICAOCommon.SceneUtils
        scene.DeleteShape(m_objShapePart)
        scene = Nothing

        ' release class variables
        m_cCompToEdit = Nothing
        m_cPlacement = Nothing
        m_objShapePart = Nothing
        m_cIZElement = Nothing

        Utils.ResetInteractor(objPage)
      End If
    End If

    'return the focus to main window
    Try
      ' Both calls are late-bound and may fail once the shape or page is gone, so they are wrapped
      ' in their own Try.
      Dim hWnd As Integer = objPage.application.HWND
      apiSetFocus(hWnd)
      ' When the trackball toggle is off the interactor is reset, and the trackball started on
      ' load does not stay active after closing.
      If Not ToggleTriBall.Checked Then
        Utils.ResetInteractor(objPage)
      End If
    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' Also runs on MouseEnter, so the scene selection is checked again whenever the pointer comes
  ''' back over the form.
  ''' </summary>
  Private Sub dlgIxtavan_Activated(sender As Object, e As EventArgs) Handles Me.Activated, Me.MouseEnter
    If m_objShapePart Is Nothing Then Exit Sub

    ' Both stay late-bound because they hold scene page and shape objects.
    Dim objPage, obj As Object

    ' under ironcad
    ' get the recent selected item
    objPage = m_objShapePart.application.activepage

    ' if on edit mode retrieve the last part selected
    If m_bOnEdit Then
      'get the latest selected shape
      If objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.triShape).Count > 0 Then
        ' The selection collection is 1-based, so Item(1) is the first selected shape.
        obj = objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.triShape).Item(1)
        ' The reference check tells whether the user picked a different shape while the dialog was
        ' in the background.
        If obj Is m_objShapePart Then
          'all is ok keep editing
        Else
          ' if not the same as original
          If Utils.isAnIronPROSeeger(obj) Then
            ' change the remote object
            m_objShapePart = obj
            ' remove the current part
            m_cCompToEdit = Nothing
            ' set the new part
            m_cCompToEdit = New Seeger(m_objShapePart)
            ' update the dialog
            updateDialog()
          Else
            ' try to close the dialog
            Try
              ' Another kind of shape was selected, so the edited shape is reselected. If that
              ' throws, the shape is gone and the dialog closes.
              Utils.SelectShapeInScene(m_objShapePart)
            Catch ex As Exception
              Me.Close()
            End Try
          End If
        End If
      Else
        'verify the selection
        Try
          ' No shape is selected, so the edited shape is reselected, closing the dialog if that
          ' fails.
          Utils.SelectShapeInScene(m_objShapePart)
        Catch ex As Exception
          Me.Close()
        End Try
      End If
    Else
      ' simply verify the selection
      Try

        'get the latest selected shape
        If objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.triShape).Count = 0 Then
          'restore the current selection if no shape is selected
          Utils.SelectShapeInScene(m_objShapePart)
        Else
          ' if on new shape always restore teh current used shape
          If objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.triShape).Item(1) Is m_objShapePart Then
            'all is ok keep editing
          Else
            ' restore the current shape
            Utils.SelectShapeInScene(m_objShapePart)
          End If
        End If
      Catch ex As Exception
        ' Any failure while checking or restoring the selection in insert mode closes the dialog,
        ' which also runs the FormClosing cleanup.
        Me.Close()
      End Try
    End If

  End Sub

  Private Sub ToggleTriBall_CheckedChanged(sender As Object, e As EventArgs) Handles ToggleTriBall.CheckedChanged
    ' Saved on each change so the next Load starts with the same toggle state. Load treats any
    ' non-zero stored value as checked.
    SaveSetting("IronPROXT-Ixtavan", "Dialog", "TriBall", Val(ToggleTriBall.Checked))
  End Sub

  ''' <summary>
  ''' Handles all six radio buttons. Each button's Tag holds its component ID, events from
  ''' unchecking are ignored, and the Created test skips events raised while the controls are still
  ''' being built.
  ''' </summary>
  Private Sub OptIxtavan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptSeeger1.CheckedChanged, _
                                                                                                            OptSeeger2.CheckedChanged, _
                                                                                                            OptSeeger3.CheckedChanged, _
                                                                                                            OptSeeger4.CheckedChanged, _
                                                                                                            OptSeeger5.CheckedChanged, OptSeeger6.CheckedChanged

    'check the selected item and update the related button
    Dim ctrl As RadioButton = sender

    'if not created avoid to launch
    If Not ctrl.Created Then Exit Sub

    'the button has been checked go on and upload data
    If ctrl.Checked Then

      'read the control InteractionID
      m_iIDComponent = Val(ctrl.Tag)

      'update the button
      If m_iIDComponent = 1 Or m_iIDComponent = 3 Or m_iIDComponent = 5 Then
        ' Odd IDs belong to the first tab's drop button. Its Tag is read later by GetUpdateMode
        ' and by the tab-change handler.
        dropBtnIxtaVanhaft.Appearance.Image = ctrl.Image
        dropBtnIxtaVanhaft.Tag = ctrl.Tag
      Else
        ' Even IDs go to the second tab's drop button in the same way.
        dropBtnSeegerHole.Appearance.Image = ctrl.Image
        dropBtnSeegerHole.Tag = ctrl.Tag
      End If

      ' populate combo normative according with the normativa and seeger id
      populateComboNormative()

      'update the dialog
      Select Case m_iIDComponent
        ' IDs 1 and 2 offer the chamfer option. For IDs 3 to 6 the toggle is also unchecked, so a
        ' hidden checked toggle cannot pass a chamfer to IsHollowChamfered.
        Case 1
          ToggleChamfer.Visible = True '"Tipo 1"
        Case 2
          ToggleChamfer.Visible = True '"Tipo 2"
        Case 3
          ToggleChamfer.Checked = False
          ToggleChamfer.Visible = False '"Tipo 3"
        Case 4
          ToggleChamfer.Checked = False
          ToggleChamfer.Visible = False '"Tipo 4"
        Case 5
          ToggleChamfer.Checked = False
          ToggleChamfer.Visible = False '"Tipo 5"
        Case 6
          ToggleChamfer.Checked = False
          ToggleChamfer.Visible = False '"Tipo 6"
      End Select

      ' Both drop-downs are closed, whichever tab the chosen button came from.
      dropBtnIxtaVanhaft.CloseUp()
      dropBtnSeegerHole.CloseUp()

    End If

  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

    ' Closing runs FormClosing, which deletes the shape if nothing was applied during an insert.
    Me.Close()

  End Sub

  Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click

    ' m_cIZElement is filled only by updateComponent and updateDialog. Load runs one of them when
    ' the standards list loads.
    Dim cLic As New IPROLic(m_cIZElement.Application)
    ' The license file is expected in the application folder, and the version text is built as
    ' major.minor.revision.
    cLic.showInformations(Utils.GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
    cLic = Nothing

  End Sub

  ''' <summary>
  ''' The selected index is used directly as the standard ID for the library folder lookup.
  ''' </summary>
  Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged

    ' on change of nromativa update the combo normative
    m_iIDNorma = ComboNorma.SelectedIndex

    'update combo
    populateComboNormative()

    'update label
    Dim strLib As String = Utils.GetLibraryDataFolder(m_iIDNorma)
    ' Adds the separator so the file name can be appended. For example, "Lib" becomes "Lib\".
    If Not strLib.EndsWith("\") Then strLib += "\"
    ' Uses family 0 explicitly. m_iIDFamily is also 0, so this is the same INI file that
    ' populateComboNormative reads.
    Dim strINIFile As String = Utils.GetLibraryINIFile(0)
    ' The tooltip shows the full INI path. StatusLabel_Click builds the same path again before
    ' opening it.
    StatusLabel.ToolTipText = strLib & strINIFile

  End Sub

  ''' <summary>
  ''' Fills measures and materials for the chosen normative. The selected item must be a
  ''' NormativeData, whose file names drive both lists.
  ''' </summary>
  Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged

    'populate diameters
    populateComboMisure()
    'populate materials
    populateComboMaterial()
    'update status bar
    Dim cNorm As NormativeData = ComboNormative.SelectedItem
    ' Shows the normative description in the status bar.
    StatusLabel.Text = cNorm.Description
    'search for taglio
    If ToggleAuto.Visible And ToggleAuto.Checked Then
      ' Each normative has its own dimension file, so the automatic measure is searched again when
      ' the toggle is visible and checked.
      searchMisuraAuto()
    End If
    'update status bar
    Try
      ' Unlike populateComboMisure, the sub-path is joined without stripping a leading separator.
      ' Errors only leave the tooltip as it was.
      Dim strLib As String = Utils.GetLibraryDataFolder(m_iIDNorma)
      If Not strLib.EndsWith("\") Then strLib += "\"
      Dim strSubPath As String = Utils.GetLibraryCompFolder(m_iIDFamily)
      Dim strFile As String = strLib + strSubPath + cNorm.FileDim
      ' This path is the file StatusLabelDatFile_Click opens.
      StatusLabelDatFile.ToolTipText = strFile
    Catch ex As Exception
    End Try

  End Sub

  Private Sub StatusLabelDatFile_Click(sender As Object, e As EventArgs) Handles StatusLabelDatFile.Click
    'open the file if exists
    If My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText) Then
      Try
        ' The file opens in Notepad with the runas verb, which asks Windows for elevation. A
        ' refusal or a launch error is ignored.
        Dim info As New ProcessStartInfo("notepad.exe")
        info.Arguments = StatusLabelDatFile.ToolTipText
        info.Verb = "runas"
        Process.Start(info)
      Catch ex As Exception
      End Try
    End If
  End Sub


  ''' <summary>
  ''' Opens the library INI file in Notepad when it exists, requesting elevation the same way as the
  ''' data-file label.
  ''' </summary>
  Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click

    Dim strLib As String = ""
    strLib = Utils.GetLibraryDataFolder(m_iIDNorma)
    If Not strLib.EndsWith("\") Then strLib += "\"
    Dim strINIFile As String = Utils.GetLibraryINIFile(0)
    ' A missing file makes the click do nothing.
    If My.Computer.FileSystem.FileExists(strLib & strINIFile) Then
      Try
        Dim info As New ProcessStartInfo("notepad.exe")
        info.Arguments = strLib & strINIFile
        info.Verb = "runas"
        Process.Start(info)
      Catch ex As Exception
      End Try
    End If

  End Sub

  ''' <summary>
  ''' The prefix text box can be edited only while the prefix toggle is checked.
  ''' </summary>
  Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged

    'set the enable status for pn prefix
    txtBOMPrefix.Enabled = TogglePNPrefix.Checked

  End Sub

  ''' <summary>
  ''' Each index enables a different pair of text boxes. Enabled boxes turn white and disabled ones
  ''' WhiteSmoke, matching the order the items were added in Load.
  ''' </summary>
  Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged

    'manage the enableing of the panels
    If ComboPNMode.SelectedIndex = 0 Then 'automatic
      txtDescr.Enabled = False
      txtPN.Enabled = False
      txtDescr.BackColor = Color.WhiteSmoke
      txtPN.BackColor = Color.WhiteSmoke
    ElseIf ComboPNMode.SelectedIndex = 1 Then 'custom
      txtDescr.Enabled = True
      txtPN.Enabled = True
      txtDescr.BackColor = Color.White
      txtPN.BackColor = Color.White
    ElseIf ComboPNMode.SelectedIndex = 2 Then 'custom
      txtDescr.Enabled = True
      txtPN.Enabled = False
      txtDescr.BackColor = Color.White
      txtPN.BackColor = Color.WhiteSmoke
    ElseIf ComboPNMode.SelectedIndex = 3 Then 'custom
      txtDescr.Enabled = False
      txtPN.Enabled = True
      txtDescr.BackColor = Color.WhiteSmoke
      txtPN.BackColor = Color.White
    End If

  End Sub

  Private Sub ToggleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged

    ' searchMisuraAuto unchecks the toggle when no measure matches. That re-enters this handler
    ' with Checked False, which re-enables the measure combo.
    If ToggleAuto.Checked Then
      searchMisuraAuto()
    Else
      ComboMeasure.Enabled = True
    End If

  End Sub

  ''' <summary>
  ''' Changes only how the shape's surfaces look. The hollow itself is created or removed by
  ''' updateComponent on Apply.
  ''' </summary>
  Private Sub ComboHollowMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboHollowMode.SelectedIndexChanged
    'manage the hollow selection
    If ComboHollowMode.SelectedIndex = 0 Then
      ' select normal the surfaces
      ToggleChamfer.Enabled = False
      ' With no hollow the chamfer choice does not apply, so the toggle is disabled.
      Utils.SetSurfaceNormal(m_objShapePart)
    Else
      ToggleChamfer.Enabled = True
      ' Index 2 shows the shape in preview style. Index 1 keeps normal surfaces.
      If ComboHollowMode.SelectedIndex = 2 Then
        Utils.SetSurfacePreview(m_objShapePart)
      Else
        Utils.SetSurfaceNormal(m_objShapePart)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Apply runs first, so m_bOnEdit is True when Close triggers FormClosing and the shape is kept,
  ''' unless preview-only mode is selected.
  ''' </summary>
  Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
    'update the component
    btnApply_Click(Me.btnApply, New System.EventArgs())
    'close the dialog
    Me.Close()
  End Sub

  ''' <summary>
  ''' Passing True means the hollow is created or removed as well as the component being updated.
  ''' </summary>
  Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

    'updatecomponent
    updateComponent(True)

    ' From here on the shape counts as committed. FormClosing no longer deletes it, and
    ' GetUpdateMode compares the controls against the applied component.
    m_bOnEdit = True
    'saving settings
    saveSettings()

  End Sub

  Private Sub ComboCustomValues_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
    ' Skipped during Load so filling the combo does not write into a grid cell.
    If m_bOnInit Then Exit Sub

    'set the value of the selected cell
    Dim cCell As DataGridViewCell = ComboCustomValues.Tag
    If Not cCell Is Nothing Then
      cCell.Value = ComboCustomValues.Text
    End If
  End Sub

  Private Sub ComboCustomTitles_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
    ' Same Load guard and Tag-held target cell as the values combo, but for the title column.
    If m_bOnInit Then Exit Sub

    'set the value of the selected cell
    Dim cCell As DataGridViewCell = ComboCustomTitles.Tag
    If Not cCell Is Nothing Then
      cCell.Value = ComboCustomTitles.Text
    End If
  End Sub

  Private Sub GridCustomData_Leave(sender As Object, e As EventArgs) Handles GridCustom.Leave
    ' Clears the highlighted cell when focus leaves the grid.
    GridCustom.ClearSelection()

  End Sub

  Private Sub GridCustomData_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles GridCustom.CellEnter

  End Sub

  ' Active the trackball
  Private Sub btnTriBall_Click(sender As Object, e As EventArgs) Handles btnTriBall.Click
    ' Needs the shape, because the host window handle comes from the shape's application.
    Dim hWnd As Integer = m_objShapePart.application.HWND
    apiSetFocus(hWnd)
    ' Posts a key-down message with key code 121 to the host window after focusing it. Posting
    ' does not wait for the host to handle it.
    apiPostMessage(hWnd, WM_KEYDOWN, 121, "")
  End Sub

#Region "Private Methods"

  ' init the data grid view
  Private Sub initGridCustom()
    ' Builds a two-column grid with 25 fixed empty rows for custom name and value pairs. Column 0
    ' is greyed, and the user can neither add rows nor resize or reorder columns.
    With GridCustom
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
      .Rows.Clear()
      ' Gives a starting size of 25 rows. updateComponent adds rows in blocks of 5 when the
      ' component returns more data.
      .Rows.Add(25)
      .Columns(0).Name = My.Resources.CUSTOM_NAME
      .Columns(1).Name = My.Resources.CUSTOM_VALUE
      .ClearSelection()
      .Refresh()
    End With
    On Error GoTo 0
  End Sub

  

  ' populate combo standard
  Private Sub populateComboNormative()

    ' The INI file for the current standard and family lists the normatives for each component ID.
    Dim strLib As String = Utils.GetLibraryDataFolder(m_iIDNorma)
    Dim strNomINIFile As String = Utils.GetLibraryINIFile(m_iIDFamily)
    If Not strLib.EndsWith("\") Then strLib += "\"

    Dim strNorme As String = strLib & strNomINIFile
    ' On success, selecting the first normative starts the measure and material cascade and
    ' enables Apply and OK. When nothing matches the component ID, both buttons are disabled.
    If DataUtils.populateComboNormative(strNorme, m_iIDComponent, ComboNormative) Then
      ComboNormative.SelectedIndex = 0
      btnApply.Enabled = True
      btnOk.Enabled = True
    Else
      ' Clears the measures so a stale list from another normative cannot be applied.
      ComboMeasure.Items.Clear()
      btnApply.Enabled = False
      btnOk.Enabled = False
      StatusLabel.Text = "Normative not found"
    End If

  End Sub

  'populate combo misures con l'elenco delle misure presenti per la normativa
  Private Sub populateComboMisure()

    ' The dimension file path is built from the library folder, the family sub-folder and the
    ' normative's FileDim.
    Dim strLib As String = Utils.GetLibraryDataFolder(m_iIDNorma)
    Dim strSubPath As String = Utils.GetLibraryCompFolder(m_iIDFamily)
    If Not strLib.EndsWith("\") Then strLib += "\"
    ' strLib already ends with a separator, so a leading one is dropped from the sub-path. For
    ' example, "Lib\" plus "\Sub\" becomes "Lib\Sub\".
    If strSubPath.StartsWith("\") Then strSubPath = strSubPath.Substring(1)
    Dim cNorm As NormativeData = ComboNormative.SelectedItem
    Dim strFile As String = strLib + strSubPath + cNorm.FileDim
    ' get the current selection
    Dim strInitialSelected As String = ""
    If Not ComboMeasure.SelectedItem Is Nothing Then
      ' The current measure text is kept so the same size can be reselected after the list is
      ' reloaded.
      strInitialSelected = ComboMeasure.SelectedItem.ToString
    End If
    ' populate the diameters
    If DataUtils.populateComboMisure(strFile, ComboMeasure) Then
      'search the selected item
      If Not strInitialSelected = "" Then
        ' FindString matches by prefix and returns the first hit. With no match the first measure
        ' is selected.
        Dim iSel As Integer = ComboMeasure.FindString(strInitialSelected)
        If Not iSel < 0 Then
          ComboMeasure.SelectedIndex = iSel
        Else
          ComboMeasure.SelectedIndex = 0
        End If
      Else
        ComboMeasure.SelectedIndex = 0
      End If
    End If

  End Sub

  'populate combo materials
  Private Sub populateComboMaterial()
    ' Materials are read from the normative's FileMat in the material folder, using the same
    ' loader as the measure list.
    Dim strMatFolder As String = Utils.GetMaterialFolder()
    If Not strMatFolder.EndsWith("\") Then strMatFolder += "\"
    Dim strCurr As Object = ComboMaterial.SelectedItem
    Dim cNorm As NormativeData = ComboNormative.SelectedItem
    Dim strMatFile As String = strMatFolder & cNorm.FileMat
    If DataUtils.populateComboMisure(strMatFile, ComboMaterial) Then
      ' A Nothing selection compares equal to "" here, so with no previous material the first
      ' entry is selected.
      If strCurr <> "" Then
        Dim iSel As Integer = ComboMaterial.FindString(strCurr)
        ' A match at index 0 also falls to the Else branch, which selects index 0 anyway.
        If iSel > 0 Then
          ComboMaterial.SelectedIndex = iSel
        Else
          ComboMaterial.SelectedIndex = 0
        End If
      Else
        ComboMaterial.SelectedIndex = 0
      End If
    End If
  End Sub

  'search the diameter to search for
  Private Sub searchMisuraAuto()
    ' A match locks the measure combo so the size follows the edge. Without one, the first measure
    ' is selected and the combo is unlocked for manual choice.
    If getMisuraAuto(True) Then
      ComboMeasure.Enabled = False
      ToggleAuto.Checked = True
    Else
      ComboMeasure.SelectedIndex = 0 'select the first item
      ComboMeasure.Enabled = True
      ToggleAuto.Checked = False
    End If
  End Sub

  ' get the automatic measure for the part editing
  Private Function getMisuraAuto(ByVal bMode As Boolean) As Boolean

    ' Uses the same dimension file path as populateComboMisure, so the code returned exists in the
    ' measure list.
    Dim strLib As String = Utils.GetLibraryDataFolder(m_iIDNorma)
    Dim strSubPath As String = Utils.GetLibraryCompFolder(m_iIDFamily)
    If Not strLib.EndsWith("\") Then strLib += "\"
    If strSubPath.StartsWith("\") Then strSubPath = strSubPath.Substring(1)
    Dim cNorm As NormativeData = ComboNormative.SelectedItem
    Dim strFile As String = strLib + strSubPath + cNorm.FileDim
    ' The dimension file declares the unit its diameters use, and the edge diameter is converted
    ' into that unit.
    Dim UnitDefined As ICAOCommon.UnitUtils.ICUnit = DataUtils.GetUnitOfMeasure(strFile)

    ' Stays False unless an exact code is found and selected.
    getMisuraAuto = False

    ' The edge diameter is converted from the page unit to the file's unit and rounded to 3
    ' decimals. For example, 25.00041 becomes 25.0 before the lookup.
    Dim dblTempDim As Double = Math.Round(Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, UnitDefined), 3)


    ' bMode is passed straight to the lookup. An empty result means no code fits the diameter.
    Dim strTemp As String = DataUtils.FindCodeUsingDiameter(strFile, dblTempDim, bMode)

    If Not strTemp = "" Then
      ' Only an exact text match counts, so a code missing from the combo leaves the result False.
      Dim iSel As Integer = ComboMeasure.FindStringExact(strTemp)
      If Not iSel < 0 Then
        ComboMeasure.SelectedIndex = iSel
        getMisuraAuto = True
      End If
    End If

  End Function

  ' get true and previous values
  Private Sub getSettings()
    Try
      ' Each value falls back to its default when nothing is stored. Selecting the standard runs
      ' ComboNorma_SelectedIndexChanged.
      ComboNorma.SelectedIndex = Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "Norme", CStr(0)))
      ' The stored text is converted to Integer. Its default of 1 selects the first-tab type.
      Dim lngSeg As Integer = GetSetting("IronPROXT-Ixtavan", "Ixtavan", "ComponentAct", "1")
      ' When an edge diameter is known, the tab is forced by IsOnSolidEdge instead of following
      ' the stored ID.
      If Not m_cPlacement Is Nothing AndAlso m_cPlacement.EdgeDiameter > 0 Then
        If m_bIsOnSolidEdge Then
          ' The first tab is forced. An odd stored ID is kept; otherwise it is shown on the
          ' second-tab button while ID 1 becomes active. For example, stored 4 gives the first tab
          ' with component 1.
          If lngSeg = 1 Or lngSeg = 3 Or lngSeg = 5 Then
            TabTypes.SelectedTab = TabTypes.Tabs(0)
            dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(lngSeg - 1)
            dropBtnSeegerHole.Appearance.Image = getSeegerImage(1)
            dropBtnIxtaVanhaft.Tag = lngSeg
            dropBtnSeegerHole.Tag = 2
            m_iIDComponent = lngSeg
          Else
            TabTypes.SelectedTab = TabTypes.Tabs(0)
            dropBtnSeegerHole.Appearance.Image = getSeegerImage(lngSeg - 1)
            dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(0)
            dropBtnSeegerHole.Tag = lngSeg
            dropBtnIxtaVanhaft.Tag = 1
            m_iIDComponent = 1 '"Tipo 1"
          End If
        Else
          ' The second tab is forced. An even stored ID is kept; otherwise it is shown on the
          ' first-tab button while ID 2 becomes active.
          If lngSeg = 2 Or lngSeg = 4 Or lngSeg = 6 Then
            TabTypes.SelectedTab = TabTypes.Tabs(1)
            dropBtnSeegerHole.Appearance.Image = getSeegerImage(lngSeg - 1)
            dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(0)
            dropBtnSeegerHole.Tag = lngSeg
            dropBtnIxtaVanhaft.Tag = 1
            m_iIDComponent = lngSeg
          Else
            TabTypes.SelectedTab = TabTypes.Tabs(1)
            dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(lngSeg - 1)
            dropBtnSeegerHole.Appearance.Image = getSeegerImage(1)
            dropBtnIxtaVanhaft.Tag = lngSeg
            dropBtnSeegerHole.Tag = 2
            m_iIDComponent = 2 '"Tipo 2"
          End If
        End If
      Else
        ' With no edge diameter, the tab follows the stored ID's parity and the other tab's button
        ' gets its default (ID 1 or ID 2).
        If lngSeg = 1 Or lngSeg = 3 Or lngSeg = 5 Then
          TabTypes.SelectedTab = TabTypes.Tabs(0)
          dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(lngSeg - 1)
          dropBtnSeegerHole.Appearance.Image = getSeegerImage(1)
          dropBtnIxtaVanhaft.Tag = lngSeg
          dropBtnSeegerHole.Tag = 2
          m_iIDComponent = lngSeg
        Else
          TabTypes.SelectedTab = TabTypes.Tabs(1)
          dropBtnSeegerHole.Appearance.Image = getSeegerImage(lngSeg - 1)
          dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(0)
          dropBtnSeegerHole.Tag = lngSeg
          dropBtnIxtaVanhaft.Tag = 1
          m_iIDComponent = lngSeg
        End If
      End If

      ' Must run after m_iIDComponent is set, because the normative list depends on it. The saved
      ' indexes are applied afterwards.
      populateComboNormative()
      ' An index beyond the reloaded list throws, and the Catch then skips every later setting,
      ' leaving those controls at their current values.
      ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "IDNormative", CStr(0)))
      ComboMeasure.SelectedIndex = Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "IDMeasure", CStr(0)))
      ComboMaterial.SelectedIndex = Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "IDMaterial", CStr(0)))
      ' Without a licence the groove and the automatic part number stay off (set on load).
      If Not m_bLicenseExpired Then ComboHollowMode.SelectedIndex = Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "IDHollowMode", CStr(0)))
      ' saveSettings writes booleans with CInt, so True is stored as -1. Any non-zero value reads
      ' back as checked.
      TogglePNPrefix.Checked = Not (Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "AddPrefix", CStr(0))) = 0)
      ToggleBOM.Checked = Not (Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "AddToBOM", CStr(1))) = 0)
      If Not m_bLicenseExpired Then ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-Ixtavan", "Ixtavan", "PNMode", CStr(0)))
      txtBOMPrefix.Text = GetSetting("IronPROXT-Ixtavan", "Ixtavan", "PNPrefix", "")
      ' The stored text is converted to the index implicitly.
      ComboPartName.SelectedIndex = GetSetting("IronPROXT-Ixtavan", "Ixtavan", "PartNameMode", CStr(0))


    Catch ex As Exception
    End Try

  End Sub
  ' save true and previuos values
  Private Sub saveSettings()
    ' Called only from Apply, so the dialog position and choices are saved only for applied
    ' components. Write errors are ignored.
    Try

      ' dialog data
      SaveSetting("IronPROXT-Ixtavan", "Dialog", "Top", CStr(Me.Top))
      SaveSetting("IronPROXT-Ixtavan", "Dialog", "Left", CStr(Me.Left))
      ' seeger data
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "Norme", CStr(ComboNorma.SelectedIndex))
      ' Stores the active component ID, which getSettings uses to choose the tab and button
      ' images.
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "ComponentAct", CStr(m_iIDComponent))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "IDNormative", CStr(ComboNormative.SelectedIndex))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "IDMeasure", CStr(ComboMeasure.SelectedIndex))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "IDMaterial", CStr(ComboMaterial.SelectedIndex))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "IDHollowMode", CStr(ComboHollowMode.SelectedIndex))


      ' CInt(True) is -1 and CInt(False) is 0. getSettings accepts any non-zero value as True.
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "AddPrefix", CInt(TogglePNPrefix.Checked))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "AddToBOM", CInt(ToggleBOM.Checked))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "PNMode", CStr(ComboPNMode.SelectedIndex))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "PNPrefix", CStr(txtBOMPrefix.Text))
      SaveSetting("IronPROXT-Ixtavan", "Ixtavan", "PartNameMode", CStr(ComboPartName.SelectedIndex))

    Catch ex As Exception
    End Try

  End Sub

#Region "Update Component"

  ' modes of update of the component
  Private Enum iModifyModes
    ''' <summary>
    ''' Returned by GetUpdateMode: none changes at most the hollow, create rebuilds the geometry,
    ''' and part update rewrites only part and BOM data.
    ''' </summary>
    fxMDModeNone = 0
    ''' <summary>
    ''' Also covers a shape that does not exist yet.
    ''' </summary>
    fxMDModeCreate = 1
    fxMDModePartUpdate = 2
  End Enum

  ' return the mode of update
  Private Function GetUpdateMode() As Integer

    ' Decides how much work Apply must do. Geometry-defining fields are checked before part-data
    ' fields, and the first difference found sets the mode.
    Dim ctrl As Infragistics.Win.Misc.UltraDropDownButton
    Dim cNorm As NormativeData

    'get the controll
    If m_objShapePart Is Nothing Then
      ' No shape yet, so it must be created.
      GetUpdateMode = iModifyModes.fxMDModeCreate
      Exit Function
    End If

    If TabTypes.Tabs(0).Selected Then
      'read the button data
      ctrl = dropBtnIxtaVanhaft
      ' A non-zero Tag that differs from m_iIDComponent means the user switched type on this tab.
      ' The ID is updated as a side effect and a rebuild is requested.
      If m_iIDComponent = Val(ctrl.Tag) Then
        'exit if the selection such has not changed
      ElseIf Val(ctrl.Tag) > 0 Then 'set the flag
        m_iIDComponent = CInt(Val(ctrl.Tag))
        GetUpdateMode = iModifyModes.fxMDModeCreate
        Exit Function
      End If
    Else
      ' Same check on the second tab's button.
      ctrl = dropBtnSeegerHole
      'read the button data
      If m_iIDComponent = Val(ctrl.Tag) Then
        'exit if the selection such has not changed
      ElseIf Val(ctrl.Tag) > 0 Then 'set the flag
        m_iIDComponent = CInt(Val(ctrl.Tag))
        GetUpdateMode = iModifyModes.fxMDModeCreate
        Exit Function
      End If
    End If

    'read normative item
    cNorm = ComboNormative.SelectedItem
    Dim strFileDat As String = cNorm.FileDim

    ' No component object yet, for example on the first insert, so it must be built.
    If m_cCompToEdit Is Nothing Then
      GetUpdateMode = iModifyModes.fxMDModeCreate
      Exit Function
    End If

    ' Standard, component type, dimension file, code and normative name define the geometry, so
    ' any change to them rebuilds.
    If Not m_cCompToEdit.IDNormativa = m_iIDNorma Then
      GetUpdateMode = iModifyModes.fxMDModeCreate
      Exit Function
    ElseIf Not m_cCompToEdit.IDTypeComponent = m_iIDComponent Then
      GetUpdateMode = iModifyModes.fxMDModeCreate
      Exit Function
    ElseIf (Not m_cCompToEdit.FileData = strFileDat) Then
      GetUpdateMode = iModifyModes.fxMDModeCreate
      Exit Function
    ElseIf m_cCompToEdit.Code <> ComboMeasure.SelectedItem Then
      GetUpdateMode = iModifyModes.fxMDModeCreate
      Exit Function
    ElseIf (Not m_cCompToEdit.Normative = cNorm.Name) Then
      GetUpdateMode = iModifyModes.fxMDModeCreate
      Exit Function
    ElseIf (Not (m_cCompToEdit.FileMaterial = cNorm.FileMat)) Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf Not m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf Not m_cCompToEdit.AddToBOM = ToggleBOM.Checked Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf Not m_cCompToEdit.PartNumberAuto = ComboPNMode.SelectedIndex Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf Not m_cCompToEdit.PartNameMode = ComboPartName.SelectedIndex Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf m_cCompToEdit.Material <> ComboMaterial.SelectedItem Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf (Not (m_cCompToEdit.PartNumber = txtPN.Text)) Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf (Not (m_cCompToEdit.Description = txtDescr.Text)) Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    ElseIf (Not (m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text)) Then
      GetUpdateMode = iModifyModes.fxMDModePartUpdate
      Exit Function
    Else
      ' Custom data is compared row by row against the component's saved array. Any title or value
      ' difference needs a part update.
      Dim cData() As tCustomData = m_cCompToEdit.CustomData
      If Not cData Is Nothing Then
        For i As Integer = 0 To GridCustom.Rows.Count - 1
          If (GridCustom.Rows(i).Cells(0).Value <> cData(i).strTitle Or GridCustom.Rows(i).Cells(1).Value <> cData(i).strValue) Then
            GetUpdateMode = iModifyModes.fxMDModePartUpdate
            Exit Function
          End If
        Next
      End If
    End If

    ' Reached only when every checked field matches, so Apply touches just the hollow.
    GetUpdateMode = iModifyModes.fxMDModeNone

  End Function

  ' start the update of component
  Private Sub updateComponent(ByVal bApplyHole As Boolean)


    ' get the component update status
    Dim iStatus As Integer = GetUpdateMode()

    ' is there any changes ?
    If iStatus = iModifyModes.fxMDModeNone Then
      ' update only the hole
      If bApplyHole Then
        ' With nothing else changed, Apply only adds or removes the hollow, and only when a
        ' component already exists.
        If Not m_cCompToEdit Is Nothing Then
          If ComboHollowMode.SelectedIndex > 0 Then
            ' The hollow state and chamfer flag are written to the component before CreateHollow
            ' runs.
            m_cCompToEdit.IsHollowActive = True
            m_cCompToEdit.IsHollowChamfered = ToggleChamfer.Checked
            m_cCompToEdit.CreateHollow(m_objShapePart)
          Else
            m_cCompToEdit.IsHollowActive = False
            m_cCompToEdit.RemoveHollow(m_objShapePart)
          End If
        End If
      End If
      Exit Sub
    End If

    ' get the current normative file
    Dim cNorm As NormativeData = ComboNormative.SelectedItem
    ' The FileDim name is stored in the component and later compared by GetUpdateMode.
    Dim strFileDat As String = cNorm.FileDim

    ' if the remote object is not available create it
    If (m_cCompToEdit Is Nothing) Then
      ' add the component
      m_cCompToEdit = New Seeger
    End If
    ' Every control value is copied into the component before the create or update call, whatever
    ' the mode.
    If Not m_cCompToEdit Is Nothing Then
      'update all other data
      m_cCompToEdit.IDNormativa = m_iIDNorma
      m_cCompToEdit.IDTypeComponent = m_iIDComponent
      m_cCompToEdit.FileData = strFileDat
      m_cCompToEdit.FileMaterial = cNorm.FileMat
      m_cCompToEdit.Material = ComboMaterial.SelectedItem
      Dim strMatFolder As String = Utils.GetMaterialFolder()
      If Not strMatFolder.EndsWith("\") Then strMatFolder += "\"
      Dim strMatFile As String = strMatFolder & cNorm.FileMat
      ' Density is read from the same material file, keyed by the material name.
      m_cCompToEdit.Density = DataUtils.GetMaterialDensity(strMatFile, ComboMaterial.SelectedItem)
      m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked
      m_cCompToEdit.AddToBOM = ToggleBOM.Checked
      m_cCompToEdit.Code = ComboMeasure.SelectedItem
      m_cCompToEdit.PartNumberAuto = ComboPNMode.SelectedIndex
      m_cCompToEdit.PartNameMode = ComboPartName.SelectedIndex
      m_cCompToEdit.IsHollowChamfered = ToggleChamfer.Checked
      m_cCompToEdit.Normative = cNorm.Name
      m_cCompToEdit.NormativeDescription = cNorm.Description
      m_cCompToEdit.PartNumber = txtPN.Text
      m_cCompToEdit.Description = txtDescr.Text
      m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text
      ' set the guid of the component
      If Not m_bOnEdit Then
        ' When inserting, the unique ID is read only once a shape exists. In edit mode the shape
        ' is always present.
        If Not m_objShapePart Is Nothing Then m_cCompToEdit.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
      Else
        m_cCompToEdit.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
      End If

      ' custom data
      Dim cCustomData(GridCustom.RowCount) As tCustomData
      If Not cCustomData Is Nothing Then
        For i As Integer = 0 To GridCustom.Rows.Count - 1
          cCustomData(i).strTitle = GridCustom.Rows.Item(i).Cells(0).Value
          cCustomData(i).strValue = GridCustom.Rows.Item(i).Cells(1).Value
        Next
      End If
      ' The whole grid is handed over, including empty rows.
      m_cCompToEdit.CustomData = cCustomData

      ' create the shape
      If m_objShapePart Is Nothing Then
        'generate the part
        m_objShapePart = m_cCompToEdit.Create(m_cPlacement.Parent)
        ' A newly created shape is moved to the placement's position and then rotated by its axis
        ' vector and angle.
        If Not m_objShapePart Is Nothing Then
          Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
          Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
        End If
      Else
        ' For an existing shape, create mode rebuilds it in place and part-update mode rewrites
        ' only its BOM information.
        If iStatus = iModifyModes.fxMDModeCreate Then
          m_cCompToEdit.CreateInPart(m_objShapePart)
        Else
          m_cCompToEdit.setBOMInformations(m_objShapePart)
        End If


      End If

      ' update the hole
      If bApplyHole Then
        ' Unlike the no-change path, IsHollowActive is not set here. CreateHollow or RemoveHollow
        ' acts on the shape directly.
        If ComboHollowMode.SelectedIndex > 0 Then
          m_cCompToEdit.CreateHollow(m_objShapePart)
        Else
          m_cCompToEdit.RemoveHollow(m_objShapePart)
        End If
      End If

      ' Refreshed so btnInfo_Click uses the part of the component just updated.
      m_cIZElement = m_cCompToEdit.IZElementPart

      'update the dialog data
      txtDescr.Text = m_cCompToEdit.Description
      txtPN.Text = m_cCompToEdit.PartNumber

      ' Reloads the grid from the component. Entries with an empty title or value are skipped.
      cCustomData = m_cCompToEdit.CustomData
      If Not cCustomData Is Nothing Then
        For iID As Integer = 0 To cCustomData.Length - 1
          'add the custom data to the grid
          If cCustomData(iID).strTitle <> "" And cCustomData(iID).strValue <> "" Then
            ' The grid grows by 5 rows once the index reaches its last row. For example, with 25
            ' rows, index 24 adds rows for a total of 30.
            If iID >= GridCustom.RowCount - 1 Then GridCustom.Rows.Add(5)
            GridCustom.Rows(iID).Cells(0).Value = cCustomData(iID).strTitle
            GridCustom.Rows(iID).Cells(1).Value = cCustomData(iID).strValue
          End If
        Next
      End If

      'Update the hole
      If ComboHollowMode.SelectedIndex = 2 Then
        ' Preview-only mode (index 2) shows the shape as a preview. Otherwise the surfaces are
        ' shown as normal.
        Utils.SetSurfacePreview(m_objShapePart)
      Else
        Utils.SetSurfaceNormal(m_objShapePart)
      End If
      ' The late-bound page update makes the scene redraw the changes.
      m_objShapePart.application.activepage.update()

    End If

  End Sub

  ' update dialog data
  Private Sub updateDialog()
    'update controls according with shaft or hole
    m_iIDComponent = m_cCompToEdit.IDTypeComponent
    'update the dialog
    Select Case m_iIDComponent
      ' Same chamfer visibility rule as the radio handler, driven here by the edited component's
      ' type.
      Case 1
        ToggleChamfer.Visible = True '"Tipo 1"
      Case 2
        ToggleChamfer.Visible = True '"Tipo 2"
      Case 3
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 3"
      Case 4
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 4"
      Case 5
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 5"
      Case 6
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 6"
    End Select
    'get the norame
    m_iIDNorma = m_cCompToEdit.IDNormativa
    ' Selecting the standard runs ComboNorma_SelectedIndexChanged, which reloads the normative
    ' list.
    ComboNorma.SelectedIndex = m_iIDNorma
    ' Odd types select the first tab and show their image on its button. The other tab's button is
    ' reset to its default ID (2 or 1).
    If m_iIDComponent = 1 Or m_iIDComponent = 3 Or m_iIDComponent = 5 Then
      dropBtnIxtaVanhaft.Tag = m_iIDComponent
      dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(m_iIDComponent - 1)
      TabTypes.Tabs(0).Selected = True
      dropBtnSeegerHole.Appearance.Image = getSeegerImage(1)
      dropBtnSeegerHole.Tag = 2
    Else
      dropBtnSeegerHole.Tag = m_iIDComponent
      dropBtnSeegerHole.Appearance.Image = getSeegerImage(m_iIDComponent - 1)
      TabTypes.Tabs(1).Selected = True
      dropBtnIxtaVanhaft.Appearance.Image = getSeegerImage(0)
      dropBtnIxtaVanhaft.Tag = 1
    End If
    'update eventually all other data
    populateComboNormative()
    ' Selections are restored by exact text. A value that is no longer in a list keeps whatever
    ' the reload selected.
    Dim iSelec As Integer = ComboNormative.FindStringExact(m_cCompToEdit.Normative)
    If Not iSelec < 0 Then
      ComboNormative.SelectedIndex = iSelec
    End If
    iSelec = ComboMeasure.FindStringExact(m_cCompToEdit.Code)
    If Not iSelec < 0 Then
      ComboMeasure.SelectedIndex = iSelec
    End If
    iSelec = ComboMaterial.FindStringExact(m_cCompToEdit.Material)
    If Not iSelec < 0 Then
      ComboMaterial.SelectedIndex = iSelec
    End If
    TogglePNPrefix.Checked = m_cCompToEdit.AddPrefixTOPartNumber
    ToggleBOM.Checked = m_cCompToEdit.AddToBOM
    ' The stored PartNumberAuto index runs the PN mode handler, which enables the matching text
    ' boxes.
    ComboPNMode.SelectedIndex = m_cCompToEdit.PartNumberAuto
    ComboPartName.SelectedIndex = m_cCompToEdit.PartNameMode
    ToggleChamfer.Checked = m_cCompToEdit.IsHollowChamfered

    ' Text fields are filled after the PN mode is set, so they show the component's stored values.
    txtBOMPrefix.Text = m_cCompToEdit.PrefixPartNumber
    txtDescr.Text = m_cCompToEdit.Description
    txtPN.Text = m_cCompToEdit.PartNumber

    'setting component
    m_cIZElement = m_cCompToEdit.IZElementPart

    'custom data
    Dim cCustomData() As tCustomData
    cCustomData = m_cCompToEdit.CustomData
    If Not cCustomData Is Nothing Then
      For iID As Integer = 0 To cCustomData.Length - 1
        'add the custom data to the grid
        If cCustomData(iID).strTitle <> "" And cCustomData(iID).strValue <> "" Then
          ' Rows are written by array index into the fixed grid. Entries with an empty title or
          ' value leave their row unchanged.
          GridCustom.Rows(iID).Cells(0).Value = cCustomData(iID).strTitle
          GridCustom.Rows(iID).Cells(1).Value = cCustomData(iID).strValue
        End If
      Next
    End If
  End Sub

#End Region

  ' on change of the tabpage
  Private Sub TabTypes_SelectedTabChanged(ByVal sender As Object, ByVal e As SelectedTabChangedEventArgs) Handles TabTypes.SelectedTabChanged
    ' Ignored during Load, which sets the tabs and IDs itself.
    If m_bOnInit Then Exit Sub

    If TabTypes.Tabs(0).Selected Then
      ' Switching tabs reactivates that tab's remembered component ID from its drop button's Tag.
      m_iIDComponent = Val(dropBtnIxtaVanhaft.Tag)
    Else
      m_iIDComponent = Val(dropBtnSeegerHole.Tag)
    End If

    'populate combo normative
    populateComboNormative()

    'update the dialog
    Select Case m_iIDComponent
      ' Same chamfer visibility rule as the radio handler, applied after the tab switch.
      Case 1
        ToggleChamfer.Visible = True '"Tipo 1"
      Case 2
        ToggleChamfer.Visible = True '"Tipo 2"
      Case 3
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 3"
      Case 4
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 4"
      Case 5
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 5"
      Case 6
        ToggleChamfer.Checked = False
        ToggleChamfer.Visible = False '"Tipo 6"
    End Select
  End Sub

  ' private function to retrieve the right image 
  Private Function getSeegerImage(ByVal iID As Integer) As Image
    ' iID is zero-based, the component ID minus 1. Values outside 0 to 5 return Nothing.
    getSeegerImage = Nothing
    Select Case iID
      Case 0
        ' Each image is taken from the matching radio button, so the drop buttons show the same
        ' picture as the options.
        getSeegerImage = OptSeeger1.Image
      Case 1
        getSeegerImage = OptSeeger2.Image
      Case 2
        getSeegerImage = OptSeeger3.Image
      Case 3
        getSeegerImage = OptSeeger4.Image
      Case 4
        getSeegerImage = OptSeeger5.Image
      Case 5
        getSeegerImage = OptSeeger6.Image
    End Select
  End Function

 
#End Region

End Class
