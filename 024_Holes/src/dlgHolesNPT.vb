''' <summary>
''' Dialog that creates or edits a threaded hole shape in the host scene, setting its size, length,
''' pitch, taper angle and callout. On load it fills the standard, size and preset combos. In edit
''' mode it reads the hole's current values. For a new hole it restores the last registry values and
''' pushes them into the shape at once. Apply builds a HoleNPT from the controls, writes it to the
''' held shape with UpdateShape, and switches the dialog to edit mode, so closing keeps the shape;
''' closing a hole that was never applied deletes it. The flags m_bOnInit and m_bDontUpdateLen stop
''' the unit handler from converting the length while code sets controls, and named presets are kept
''' as tab-separated lines in NPTHoleSettings.dat, each keyed by a numeric ID.
''' </summary>
Public Class dlgHolesNPT

#Region "Api declaration"
    ''' <summary>
    ''' Used to give keyboard focus back to the host application's main window, whose handle comes
    ''' from the application object's HWND.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' Used with a window handle to queue a key message in the host window; lParam is passed as an
    ''' empty string.
    ''' </summary>
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, _
                                                                                ByVal wMsg As Integer, _
                                                                                ByVal wParam As Integer, _
                                                                                ByVal lParam As String) As Integer

    Private Const WM_KEYDOWN = &H100
    Private Const WM_KEYUP = &H101
#End Region

#Region "Private variables"

    ''' <summary>
    ''' True when the held shape is an existing hole being edited. Apply sets it, which makes
    ''' FormClosing keep the shape and Activated follow scene selection.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Hole shape the dialog writes to; Load, Activated, TriBall and Apply all dereference it, and
    ''' FormClosing clears it after deleting a new hole.
    ''' </summary>
    Private m_objShapeHole As Object
    ''' <summary>
    ''' Instance shape of the parent of the hole's tree shape, refreshed whenever Activated switches
    ''' to another hole.
    ''' </summary>
    Private m_objPartToDrill As Object
    Private m_objPage As Object
    ''' <summary>
    ''' Result of CalcValueOfThrough for the current hole, recomputed together with the other hole
    ''' data on each switch.
    ''' </summary>
    Private m_dblLungPart As Double
    Private m_iPrecision As Integer
    ''' <summary>
    ''' While True, ComboUnit_SelectedIndexChanged returns at once, so setting the unit in code does
    ''' not convert the length text.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Diameter of the selected size, copied from its ThreadInfo when the size changes and read by
    ''' updateHoleNPT.
    ''' </summary>
    Private m_dblDiam As Double
    Private m_bOnStartup As Boolean
    ''' <summary>
    ''' Set only around the unit change caused by picking a standard, because those lengths are
    ''' already in the standard's own unit.
    ''' </summary>
    Private m_bDontUpdateLen As Boolean
    ''' <summary>
    ''' Host application object, handed to the license dialog in btnInfo_Click; it must be set
    ''' through IZBaseApp before that button is used.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp

#End Region

#Region "Construction & Dispose"
    ''' <summary>
    ''' The active language is set before InitializeComponent, which creates the controls and their
    ''' texts.
    ''' </summary>
    Sub New()

        ' Il codice che segue è richiesto da Progettazione Windows Form.
        Utils.setActiveLanguage()

        InitializeComponent()

        ' La chiamata a InitializeComponent è richiesta da Progettazione Windows Form.

    End Sub

#End Region

#Region "Public properties"
    ''' <summary>
    ''' Write-only; the value is stored untyped-to-typed, so it must be an object of the host's
    ''' IZBaseApp interface.
    ''' </summary>
    WriteOnly Property IZBaseApp() As Object
        Set(ByVal value As Object)
            m_cIZBaseApp = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads; Load picks the edit path or the new-hole path from it.
    ''' </summary>
    Property OnEdit() As Boolean
        Get
            OnEdit = m_bOnEdit
        End Get
        Set(ByVal Value As Boolean)
            m_bOnEdit = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before the form loads, since Load reads its application and page without a null
    ''' check.
    ''' </summary>
    Property ShapeHole() As Object
        Get
            ShapeHole = m_objShapeHole
        End Get
        Set(ByVal Value As Object)
            m_objShapeHole = Value
        End Set
    End Property

#End Region

#Region "Form Events"
    ''' <summary>
    ''' Load restores window state, binds the hole to its part and page, fills the combos, then
    ''' fills the controls either from the existing hole or from stored settings.
    ''' </summary>
    Private Sub dlgHolesNPT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The registry default "1" makes the toggle checked on first run; any stored value whose
        ' Val is zero unchecks it.
        ToggleTriBall.Checked = Not (Val(GetSetting("IronPROXT-HolesNPT", "Dialog", "TriBall", CStr(1))) = 0)

        ' Position defaults to the form's current value when nothing is stored; saveSettings
        ' writes it back only on Apply.
        Me.Top = Val(GetSetting("IronPROXT-HolesNPT", "Dialog", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-HolesNPT", "Dialog", "Left", CStr(Me.Left)))

        ' The checks use the area of all screens. Too far right or down moves to the primary
        ' screen's middle; left of or above them moves to their edge.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y

        ' Maps the hole shape to its entry among the active page's child shapes; with no match the
        ' dialog stays open but no hole data is loaded.
        Dim ObjShape As Object = XFormShapeToTreeShape(m_objShapeHole.application.activePage.shape.ChildShapes, m_objShapeHole)

        If ObjShape Is Nothing Then
            Exit Sub
        End If

        m_objPartToDrill = ObjShape.parent.instanceshape
        m_objPage = m_objShapeHole.page
        m_iPrecision = m_objShapeHole.application.DialogPrecision
        m_dblLungPart = CalcValueOfThrough(m_objShapeHole)

        m_bOnInit = True
        m_bOnStartup = True

        ' Unit index 0 is millimetres and 1 is inches; this runs while m_bOnInit is True, so no
        ' conversion happens.
        ComboUnit.SelectedIndex = 0

        populateComboNorme(ComboNormative)
        populateComboSettings(ComboSettings)

        ' Edit mode reads values back from the hole. A new hole takes the last stored values and
        ' is updated and selected at once, so the scene shows them.
        If m_bOnEdit Then
            m_bOnInit = True
            initEditHoleNPT()
            m_bOnInit = False
        Else
            m_bOnInit = False
            getSettings()
            updateHoleNPT()
            SelectShapeInScene(m_objShapeHole)
        End If

        m_bOnInit = False
        m_bOnStartup = False
        ' Only for a new hole: the TriBall button handler focuses the host and posts the key to
        ' it.
        If Not m_bOnEdit Then btnTriBall_Click(Nothing, Nothing)

        StatusLabel.Text = ""

    End Sub
    ''' <summary>
    ''' If the hole was never applied it is suppressed and deleted from the scene; focus then
    ''' returns to the host, and the interactor is reset when TriBall is off. Errors on either step
    ''' are ignored.
    ''' </summary>
    Private Sub dlgHolesNPT_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim objPage As Object

        If m_objShapeHole Is Nothing Then Exit Sub

        ' The page is taken before the hole reference is cleared, because the focus and interactor
        ' steps below still need it.
        objPage = m_objShapeHole.page
        If Not m_bOnEdit Then
            If Not m_objShapeHole Is Nothing Then
                Try
                    Dim objScene As New ICAOCommon.SceneUtils
                    m_objShapeHole.suppressed = True
                    objScene.DeleteShape(m_objShapeHole)
                    m_objShapeHole = Nothing
                    objScene = Nothing
                    ResetInteractor(objPage)
                Catch ex As Exception
                End Try
            End If
        End If
        Try
            Dim hWnd As Integer = objPage.application.HWND
            apiSetFocus(hWnd)
            If ToggleTriBall.Checked = False Then
                ResetInteractor(objPage)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' When the dialog regains focus, it syncs with what the user selected in the scene meanwhile.
    ''' </summary>
    Private Sub dlgHolesNPT_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        If m_objShapeHole Is Nothing Then Exit Sub
        Dim objShapeNew As Object = Nothing

        ' In edit mode, selecting another hole of the same kind retargets the dialog to it;
        ' selecting any other shape restores the selection to the current hole.
        If m_bOnEdit Then
            If m_objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyDocumentShape).Count > 0 Then
                ' Item(1) is the first entry of the host's highlighted-items collection; the count
                ' check above uses the document-shape list.
                Dim objChildShape As Object = m_objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyHighLighted).Item(1)
                objShapeNew = objChildShape.instanceshape

                ' Reselecting the same hole needs no reload.
                If objShapeNew Is m_objShapeHole Then Exit Sub

                If isAnIronPRONPTHole(objShapeNew) Then
                    m_objShapeHole = objShapeNew
                    m_objPartToDrill = objChildShape.parent.instanceshape
                    m_objPage = m_objShapeHole.page
                    m_iPrecision = m_objShapeHole.application.DialogPrecision
                    m_dblLungPart = CalcValueOfThrough(m_objShapeHole)
                    initEditHoleNPT()
                Else
                    ' If the selection cannot be restored, the dialog closes, and the close
                    ' handler runs with the current mode.
                    Try
                        objShapeNew.Page.ClearSelectedItems(True)
                        SelectShapeInScene(m_objShapeHole)
                    Catch ex1 As Exception
                        Me.Close()
                    End Try
                End If
            End If
        Else
            ' A new hole always takes the selection back, so the user keeps working on it.
            Try
                m_objShapeHole.Page.ClearSelectedItems(True)
                SelectShapeInScene(m_objShapeHole)
            Catch ex As Exception
                Me.Close()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' In edit mode, when the scene selection has been emptied, the hole is reselected as the
    ''' pointer enters the dialog.
    ''' </summary>
    Private Sub dlgHolesNPT_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        If m_bOnEdit Then
            If Not m_objShapeHole Is Nothing Then
                If m_objPage.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyDocumentShape).Count = 0 Then
                    SelectShapeInScene(m_objShapeHole)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Form Button and Control Events"

    ''' <summary>
    ''' Saved as soon as it changes, so the next Load restores it even if Apply is never pressed.
    ''' </summary>
    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        SaveSetting("IronPROXT-HolesNPT", "Dialog", "TriBall", CStr(Val(ToggleTriBall.Checked)))
    End Sub
    ''' <summary>
    ''' Refills the sizes from the chosen standard's file and builds the length list in the same
    ''' order. The unit is then set from IsImperial.
    ''' </summary>
    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
        Dim cNPTInfo As ThreadInfo = Nothing
        Dim cHoleInfo As ThreadNormative = Nothing

        cHoleInfo = CType(ComboNormative.SelectedItem, ThreadNormative)
        populateComboNPT(comboNPTDim, cHoleInfo.FileName)

        ComboLength.Items.Clear()
        For i As Integer = 0 To comboNPTDim.Items.Count - 1
            cNPTInfo = CType(comboNPTDim.Items(i), ThreadInfo)
            ' Commas become dots because Val, which reads these texts back, only takes a dot as
            ' decimal separator.
            ComboLength.Items.Add(cNPTInfo.Length.ToString.Replace(",", "."))
        Next

        ' Guards the unit change below so the standard's lengths, already in its unit, are not
        ' converted.
        m_bDontUpdateLen = True
        If cHoleInfo.IsImperial = False Then
            ComboUnit.SelectedIndex = 0
        Else
            ComboUnit.SelectedIndex = 1
        End If
        m_bDontUpdateLen = False

        If ToggleCallout.Checked Then txtCallout.Text = elaborateCalloutString()
    End Sub

    ''' <summary>
    ''' Copies the chosen size's length, diameter, taper angle and pitch into the controls, then
    ''' rebuilds the callout.
    ''' </summary>
    Private Sub comboNPTDim_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboNPTDim.SelectedIndexChanged
        Dim cNPTInfo As ThreadInfo

        cNPTInfo = CType(comboNPTDim.SelectedItem, ThreadInfo)
        ' A size with no length (zero or less) keeps the length already typed.
        If cNPTInfo.Length > 0 Then ComboLength.Text = cNPTInfo.Length.ToString.Replace(",", ".")
        m_dblDiam = cNPTInfo.Diameter
        ComboTaperAngle.Text = cNPTInfo.TaperAngle.ToString.Replace(",", ".")
        txtPitch.Text = cNPTInfo.Pitch0.ToString.Replace(",", ".")

        ' A size with a fixed taper angle locks the taper field; otherwise the field is shown for
        ' input.
        If Val(cNPTInfo.TaperAngle.ToString.Replace(",", ".")) > 0 Then
            lblTaperAngle.Enabled = False
            ComboTaperAngle.Enabled = False
        Else
            lblTaperAngle.Visible = True
            ComboTaperAngle.Visible = True
        End If

        ' A second pitch, when the size has one, lists both pitches for choice; otherwise the list
        ' is left as it was.
        If cNPTInfo.Pitch1 <> 0 Then
            ComboPitch.Items.Clear()
            ComboPitch.Items.Add(cNPTInfo.Pitch0.ToString.Replace(",", "."))
            ComboPitch.Items.Add(cNPTInfo.Pitch1.ToString.Replace(",", "."))
        End If
        txtCallout.Text = elaborateCalloutString()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        'Show InfoDialog 
        Dim cIPROLic As New IPROMain.IPROLic(m_cIZBaseApp)
        cIPROLic.showInformations(GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, CStr(My.Application.Info.Version.Major) + "." + CStr(My.Application.Info.Version.Minor) + "." + _
         CStr(My.Application.Info.Version.Revision))
        cIPROLic = Nothing
    End Sub

    ''' <summary>
    ''' Focuses the host window and posts a key-down for virtual key &amp;H79; m_objShapeHole must
    ''' be set.
    ''' </summary>
    Private Sub btnTriBall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        Dim hWnd As Integer = m_objShapeHole.application.HWND
        apiSetFocus(hWnd)
        apiPostMessage(hWnd, WM_KEYDOWN, &H79, "")
    End Sub

    ''' <summary>
    ''' Writes the controls to the hole and stores them as defaults. Setting m_bOnEdit keeps the
    ''' hole on close and makes Activated follow scene selection.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        If Not m_objShapeHole Is Nothing Then
            updateHoleNPT()
            m_bOnEdit = True
            saveSettings()
        End If

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply runs first, so m_bOnEdit is True by the time the close handler runs and the hole
        ' is kept.
        btnApply_Click(btnApply, New System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pitch text can only be typed while the toggle is on; otherwise it keeps the size's pitch.
    ''' </summary>
    Private Sub ToggleEditPitch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleEditPitch.CheckedChanged
        txtPitch.Enabled = ToggleEditPitch.Checked
        lblThreadPitch.Enabled = ToggleEditPitch.Checked
        lblP.Enabled = ToggleEditPitch.Checked

    End Sub

    ''' <summary>
    ''' Converts the typed length when the user switches units. For example, 1 inch becomes 25.4 mm,
    ''' and 10 mm becomes 0.3937, shown as 0.39 inches.
    ''' </summary>
    Private Sub ComboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboUnit.SelectedIndexChanged
        Dim objUnitUtils As ICAOCommon.UnitUtils
        Dim dblNewLen As Double

        If m_bOnInit Then Exit Sub
        If m_bDontUpdateLen Then Exit Sub

        objUnitUtils = New ICAOCommon.UnitUtils
        If ComboUnit.SelectedIndex = 0 Then 'mm
            dblNewLen = objUnitUtils.ConvertUnits(m_objPage, Val(ComboLength.Text.Replace(",", ".")), ICAOCommon.UnitUtils.ICUnit.ICInches, ICAOCommon.UnitUtils.ICUnit.ICMillimeters)
        Else
            dblNewLen = objUnitUtils.ConvertUnits(m_objPage, Val(ComboLength.Text.Replace(",", ".")), ICAOCommon.UnitUtils.ICUnit.ICMillimeters, ICAOCommon.UnitUtils.ICUnit.ICInches)
        End If
        ' CStr follows the current culture and may write a comma; every reader of this text
        ' replaces commas before Val.
        ComboLength.Text = CStr(Math.Round(dblNewLen, 2))
    End Sub

#End Region

#Region "Private methods"
    ''' <summary>
    ''' Callout text is "NPT " plus the size's display text, so a size shown as "1/4" gives "NPT
    ''' 1/4"; it needs a selected size.
    ''' </summary>
    Private Function elaborateCalloutString() As String
        elaborateCalloutString = "NPT " & comboNPTDim.SelectedItem.ToString
    End Function
    ''' <summary>
    ''' Builds a HoleNPT from the controls and writes it into the held hole.
    ''' </summary>
    Private Sub updateHoleNPT()

        Dim cNormData As ThreadNormative = Nothing
        cNormData = CType(ComboNormative.SelectedItem, ThreadNormative)

        Dim cHoleInfo As New HoleNPT
        ' The standard is stored by its combo index, so initEditHoleNPT can only restore it while
        ' the combo keeps the same order.
        cHoleInfo.ThreadType = ComboNormative.SelectedIndex
        cHoleInfo.IsImperial = cNormData.IsImperial
        cHoleInfo.Norme = cNormData.Name
        cHoleInfo.UnitLenght = ComboUnit.SelectedIndex
        cHoleInfo.Code = comboNPTDim.SelectedItem.ToString
        cHoleInfo.TaperAngle = Val(ComboTaperAngle.Text.Replace(",", "."))
        cHoleInfo.ThreadPitch = Val(txtPitch.Text.Replace(",", "."))
        cHoleInfo.isCallout = ToggleCallout.Checked
        If cHoleInfo.isCallout Then
            cHoleInfo.Callout = txtCallout.Text
        Else
            cHoleInfo.Callout = ""
        End If
        cHoleInfo.Diameter = m_dblDiam
        cHoleInfo.Depth = Val(ComboLength.Text.Replace(",", "."))
        cHoleInfo.ThreadDepth = Val(txtPitch.Text.Replace(",", "."))  'setting pitch e thread depth to same value
        cHoleInfo.ThreadID = ComboPitch.SelectedIndex
        cHoleInfo.Depth = Val(ComboLength.Text.Replace(",", "."))
        ' This later assignment wins, so the shape gets a thread depth equal to the hole depth.
        cHoleInfo.ThreadDepth = cHoleInfo.Depth
        cHoleInfo.UpdateShape(m_objShapeHole)
        cHoleInfo = Nothing

    End Sub

    ''' <summary>
    ''' Stores window position and the last standard, size and callout state for the next new hole;
    ''' any registry error silently ends the save.
    ''' </summary>
    Private Sub saveSettings()

        On Error GoTo ErrorHandler

        SaveSetting("IronPROXT-HolesNPT", "Dialog", "Top", CStr(Me.Top))
        SaveSetting("IronPROXT-HolesNPT", "Dialog", "Left", CStr(Me.Left))

        SaveSetting("IronPROXT-HolesNPT", "HolesNPT", "Normative", CStr(ComboNormative.SelectedIndex))
        SaveSetting("IronPROXT-HolesNPT", "HolesNPT", "Misura", CStr(comboNPTDim.SelectedIndex))
        ' CInt(True) is -1 and CInt(False) is 0; getSettings reads "-1" back as True with CBool.
        SaveSetting("IronPROXT-HolesNPT", "HolesNPT", "Callout", CStr(CInt(ToggleCallout.Checked)))

        Exit Sub

ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' The standard is set before the size because changing the standard refills the size list. The
    ''' first failure, such as a stored index now out of range, skips the remaining values.
    ''' </summary>
    Private Sub getSettings()

        On Error GoTo ErrorHandler

        ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-HolesNPT", "HolesNPT", "Normative", CStr(0)))
        comboNPTDim.SelectedIndex = Val(GetSetting("IronPROXT-HolesNPT", "HolesNPT", "Misura", CStr(0)))
        ToggleCallout.Checked = CBool(GetSetting("IronPROXT-HolesNPT", "HolesNPT", "Callout", CStr(0)))

        Exit Sub
ErrorHandler:
        Exit Sub
    End Sub
    ''' <summary>
    ''' Fills the controls from the parameters stored on the hole; if they can't be read, the
    ''' controls keep their values.
    ''' </summary>
    Private Sub initEditHoleNPT()
        Dim cHolePar As New HoleNPT

        If cHolePar.GetHoleInformationsByShape(m_objShapeHole) Then
            '...then initialize form with info of selected shape
            ComboNormative.SelectedIndex = cHolePar.ThreadType
            ' Size is matched by text after the standard has refilled the list.
            comboNPTDim.Text = cHolePar.Code
            ComboUnit.SelectedIndex = cHolePar.UnitLenght
            ' Length is set after the unit, so any conversion the unit change triggers outside
            ' Load is overwritten with the stored depth.
            ComboLength.Text = cHolePar.Depth.ToString.Replace(",", ".")
            If ComboPitch.Items.Count > 0 Then ComboPitch.SelectedIndex = cHolePar.ThreadID
            txtPitch.Text = cHolePar.ThreadPitch.ToString.Replace(",", ".")
            txtCallout.Text = cHolePar.Callout
            ' Only turns the callout on; a hole with an empty callout leaves the toggle as it was.
            If cHolePar.Callout <> "" Then ToggleCallout.Checked = True
            ComboTaperAngle.Text = cHolePar.TaperAngle.ToString.Replace(",", ".")

        End If

        cHolePar = Nothing
    End Sub

#Region "Save and Load Setting"

    ''' <summary>
    ''' Offers "NPT &lt;size&gt;x&lt;length&gt;" as the default name, for example "NPT 1/2x20"; a
    ''' blank trimmed name saves nothing, and the list is reloaded after a save.
    ''' </summary>
    Private Sub BtnSaveSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveSettings.Click
        Dim strSettingName As String = ""
        Dim objSettingNameDialog As dlgSettingName

        strSettingName = "NPT " & comboNPTDim.SelectedItem.ToString & "x" & ComboLength.Text

        objSettingNameDialog = New dlgSettingName
        objSettingNameDialog.txtSettingName.Text = strSettingName

        If objSettingNameDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strSettingName = objSettingNameDialog.txtSettingName.Text.Trim
            If strSettingName <> "" Then
                If SaveHoleSettings(strSettingName) Then
                    populateComboSettings(ComboSettings)
                End If
            End If
        End If

        objSettingNameDialog = Nothing
    End Sub

    ''' <summary>
    ''' Only presets with a positive ID can be applied or deleted; any other ID disables both
    ''' buttons.
    ''' </summary>
    Private Sub ComboSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSettings.SelectedIndexChanged
        Dim cSe As SettingInfo

        cSe = CType(ComboSettings.SelectedItem, SettingInfo)
        Select Case cSe.ID
            Case Is > 0
                btnApplySetting.Enabled = True
                btnDeleteSetting.Enabled = True
            Case Else
                btnApplySetting.Enabled = False
                btnDeleteSetting.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' Loading a preset only fills the controls; the hole changes on Apply or OK.
    ''' </summary>
    Private Sub btnApplySetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplySetting.Click
        Dim cSettingInfo As SettingInfo

        cSettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)

        Select Case cSettingInfo.ID
            Case Is > 0
                getHoleSettings(cSettingInfo.ID)
        End Select
    End Sub

    ''' <summary>
    ''' After a delete, the list is reloaded, nothing is selected, and both buttons are disabled;
    ''' errors, including a failure to open the temporary file, are swallowed here.
    ''' </summary>
    Private Sub btnDeleteSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteSetting.Click
        Dim cSettingInfo As SettingInfo

        Try
            If ComboSettings.SelectedItem Is Nothing Then Exit Sub
            cSettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)
            Select Case cSettingInfo.ID
                Case Is > 0
                    If deleteHoleSettings(cSettingInfo.ID) Then
                        populateComboSettings(ComboSettings)
                        btnApplySetting.Enabled = False
                        btnDeleteSetting.Enabled = False
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Appends one preset line to NPTHoleSettings.dat. Returns True on success; on failure it shows
    ''' the error and returns False.
    ''' </summary>
    Private Function SaveHoleSettings(ByVal strName As String) As Boolean
        Dim cSettingInfo As SettingInfo
        Dim iID As Integer
        Dim fileWriter As System.IO.StreamWriter = Nothing
        Dim strPrefsFolder As String
        Dim strSettingsFile As String
        Dim blnAppendMode As Boolean

        strPrefsFolder = GetPrefsFolder()
        If Not strPrefsFolder.EndsWith("\") Then strPrefsFolder = strPrefsFolder + "\"
        strSettingsFile = strPrefsFolder + "NPTHoleSettings.dat"

        If My.Computer.FileSystem.FileExists(strSettingsFile) Then
            blnAppendMode = True
        Else
            blnAppendMode = False
        End If

        Try
            fileWriter = New System.IO.StreamWriter(strSettingsFile, blnAppendMode, System.Text.Encoding.Default)

            ' The new ID is one more than the last listed preset's ID, so IDs 1, 2, 5 in file
            ' order give 6; with an empty list it is 1.
            If ComboSettings.Items.Count > 0 Then
                cSettingInfo = CType(ComboSettings.Items.Item(ComboSettings.Items.Count - 1), SettingInfo)
                iID = cSettingInfo.ID
                iID = iID + 1
            Else
                iID = 1
            End If

            Dim strLine As String
            ' Str puts a leading space before positive numbers (" 6"); Val skips it when the ID is
            ' read back. The fields, joined by tabs, are: ID, name, size, length, pitch index,
            ' pitch, callout flag, callout, and taper angle.
            strLine = Str(iID) + vbTab + strName + vbTab
            strLine = strLine + comboNPTDim.Text + vbTab
            strLine = strLine + ComboLength.Text + vbTab
            strLine = strLine + CStr(ComboPitch.SelectedIndex) + vbTab
            strLine = strLine + txtPitch.Text.Replace(",", ".") + vbTab
            strLine = strLine + CStr(CInt(ToggleCallout.Checked)) + vbTab
            strLine = strLine + txtCallout.Text.Replace(",", ".") + vbTab
            strLine = strLine + ComboTaperAngle.Text

            fileWriter.WriteLine(strLine)
            fileWriter.Flush()
            fileWriter.Close()
            Return True
        Catch ex As Exception
            SaveHoleSettings = False
            MessageBox.Show(ex.ToString, "IPROHoles - WritingSetting", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not fileWriter Is Nothing Then fileWriter.Close()
        End Try
    End Function

    ''' <summary>
    ''' Scans the preset file for the first line whose ID matches and copies its fields into the
    ''' controls. Returns True only when a line matched; "#" lines are skipped, and the standard
    ''' combo is left unchanged.
    ''' </summary>
    Private Function getHoleSettings(ByVal iID As Integer) As Boolean
        Dim strPrefsFolder As String
        Dim strLine As String
        Dim strSettingsFile As String

        strPrefsFolder = GetPrefsFolder()
        If Not strPrefsFolder.EndsWith("\") Then strPrefsFolder = strPrefsFolder + "\"
        strSettingsFile = strPrefsFolder + "NPTHoleSettings.dat"

        If My.Computer.FileSystem.FileExists(strSettingsFile) = True Then
            Dim FileReader As System.IO.StreamReader = Nothing
            Dim aSeparator As Char() = {vbTab}

            Try
                FileReader = New System.IO.StreamReader(strSettingsFile, System.Text.Encoding.Default)

                Do
                    strLine = FileReader.ReadLine
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim strEntries() As String
                            strEntries = strLine.Split(aSeparator, StringSplitOptions.None)
                            If Val(strEntries(0)) = iID Then
                                ' Field 1 is the setting's name; the values follow it as
                                ' SaveHoleSettings writes them.
                                comboNPTDim.Text = strEntries(2)
                                ComboLength.Text = strEntries(3)
                                If ComboPitch.Items.Count > 0 Then
                                    ' A stored pitch index of -1, meaning nothing was selected, is
                                    ' not applied.
                                    If Val(strEntries(4)) >= 0 Then ComboPitch.SelectedIndex = Val(strEntries(4))
                                End If
                                txtPitch.Text = strEntries(5)
                                ToggleCallout.Checked = Not (Val(strEntries(6)) = 0)
                                txtCallout.Text = strEntries(7)
                                ComboTaperAngle.Text = strEntries(8)
                                getHoleSettings = True
                                Exit Do
                            End If
                        End If
                    End If
                Loop While Not strLine Is Nothing

                FileReader.Close()

            Catch ex As Exception
                MessageBox.Show(ex.ToString, "IPROHoles - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not FileReader Is Nothing Then FileReader.Close()
            End Try
        End If

    End Function

    ''' <summary>
    ''' Copies every line except the one with the given ID into NPTHoleSettings.new, then renames
    ''' the .dat file to .bak and the .new file to .dat.
    ''' </summary>
    Private Function deleteHoleSettings(ByVal iID As Integer) As Boolean
        Dim aSeparator As Char() = {vbTab}
        Dim strPrefsFolder As String
        Dim strLine As String
        Dim strSettingsFile As String
        Dim strTempSettingsFile As String
        Dim strOldSettingsFile As String
        Dim FileReader As System.IO.StreamReader
        Dim fileWriter As System.IO.StreamWriter = Nothing

        strPrefsFolder = GetPrefsFolder()
        If Not strPrefsFolder.EndsWith("\") Then strPrefsFolder = strPrefsFolder + "\"

        strSettingsFile = strPrefsFolder + "NPTHoleSettings.dat"
        strTempSettingsFile = strPrefsFolder + "NPTHoleSettings.new"
        strOldSettingsFile = strPrefsFolder + "NPTHoleSettings.bak"

        ' Leftover .new and .bak files are removed first because the renames below fail when the
        ' target name exists.
        If My.Computer.FileSystem.FileExists(strTempSettingsFile) Then
            My.Computer.FileSystem.DeleteFile(strTempSettingsFile)
        End If
        If My.Computer.FileSystem.FileExists(strOldSettingsFile) Then
            My.Computer.FileSystem.DeleteFile(strOldSettingsFile)
        End If

        ' Opened outside the Try, so a failure here reaches the caller instead of the message box.
        fileWriter = New System.IO.StreamWriter(strTempSettingsFile, False, System.Text.Encoding.Default)

        Try
            FileReader = New System.IO.StreamReader(strSettingsFile, System.Text.Encoding.Default)

            Do
                strLine = FileReader.ReadLine
                If Not strLine Is Nothing Then
                    Dim strEntries() As String
                    strEntries = strLine.Split(aSeparator, StringSplitOptions.None)
                    ' Lines starting with "#" give Val 0 and are kept, since only positive IDs are
                    ' deleted.
                    If Val(strEntries(0)) <> iID Then
                        fileWriter.WriteLine(strLine)
                    End If
                End If
            Loop While Not strLine Is Nothing

            FileReader.Close()
            fileWriter.Close()

            My.Computer.FileSystem.RenameFile(strSettingsFile, "NPTHoleSettings.bak")
            My.Computer.FileSystem.RenameFile(strTempSettingsFile, "NPTHoleSettings.dat")

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "IPROHoles - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Not fileWriter Is Nothing Then fileWriter.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the combo with one SettingInfo per non-"#" line, showing field 1 as the name and
    ''' field 0 as the ID. File order becomes list order, which SaveHoleSettings uses to pick the
    ''' next ID. Returns True if at least one preset was added.
    ''' </summary>
    Private Function populateComboSettings(ByVal cCombo As System.Windows.Forms.ComboBox) As Boolean
        Dim strPrefsFolder As String
        Dim strLine As String
        Dim cSettingInfo As SettingInfo
        Dim strSettingsFile As String

        cCombo.Items.Clear()

        strPrefsFolder = GetPrefsFolder()
        If Not strPrefsFolder.EndsWith("\") Then strPrefsFolder = strPrefsFolder + "\"
        strSettingsFile = strPrefsFolder + "NPTHoleSettings.dat"

        If My.Computer.FileSystem.FileExists(strSettingsFile) = True Then
            Dim FileReader As System.IO.StreamReader = Nothing
            Dim aSeparator As Char() = {vbTab}

            Try
                FileReader = New System.IO.StreamReader(strSettingsFile, System.Text.Encoding.Default)

                Do
                    strLine = FileReader.ReadLine
                    If Not strLine Is Nothing Then
                        If Not strLine.StartsWith("#") Then
                            Dim strEntries() As String
                            strEntries = strLine.Split(aSeparator, StringSplitOptions.None)
                            cSettingInfo = New SettingInfo(strEntries(1), Val(strEntries(0)))
                            cCombo.Items.Add(cSettingInfo)
                            populateComboSettings = True
                        End If
                    End If
                Loop While Not strLine Is Nothing
                FileReader.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString, "IPROHoles - File Reading", MessageBoxButtons.OK, MessageBoxIcon.Error)
                If Not FileReader Is Nothing Then FileReader.Close()
            End Try
        End If
    End Function

#End Region

#End Region

End Class
