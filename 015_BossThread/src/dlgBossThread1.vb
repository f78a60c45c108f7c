' Collects the parameters of an external metric thread on a boss, held in a PShape, and builds or
' updates that thread. The caller sets Boss and OnEdit before showing the form. Load restores the
' window position, fills the combos, and takes its values either from the shape (UpdateDialog) or
' from the registry (getSettings), with m_bOnInit keeping validation quiet meanwhile. Change
' handlers rebuild the callout text and validate lengths and diameters, enabling or disabling
' Apply and OK. Apply writes every field back into the shape and calls the create or update
' routine, and named presets are saved, loaded and deleted through DataUtils.
Imports BossThread.DataUtils

Public Class dlgBossThread1

    ''' <summary>
    ''' True only while Load fills the controls; the validation handlers return early while it is
    ''' set, so filling the form in code neither flags errors nor disables the buttons.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Chooses UpdateDialog or getSettings at load, and update or create at Apply; Apply sets it to
    ''' True, so later applies update the shape that was just built.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' Must be assigned through Boss before the form loads, because Load and Activated dereference
    ''' it straight away.
    ''' </summary>
    Private m_cBossThread As PShape

    Public Sub New()

        ' Questa chiamata è richiesta da Progettazione Windows Form.
        setActiveLanguage()
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    ''' <summary>
    ''' Read by Load, so it must be set before the form is shown.
    ''' </summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal bEdit As Boolean)
            m_bOnEdit = bEdit
        End Set
    End Property

    Public WriteOnly Property Boss() As PShape
        Set(ByVal cThread As PShape)
            m_cBossThread = cThread
        End Set
    End Property


#Region "Events"
    ''' <summary>
    ''' Restores the saved position, clamps it to the visible desktop, fills the fixed combos, then
    ''' loads values from the shape or from the registry.
    ''' </summary>
    Private Sub dlgBossThread_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ripristina la posizione del Dialog con l'applicazione chiusa in precedenza
        Me.Top = Val(GetSetting("IronPROXT-BossThread1", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-BossThread1", "Dialog", "Left", Me.Left))

        ' A saved position past the right or bottom edge of the virtual screen, for example after
        ' a monitor is removed, moves the form to half the primary screen's width or height.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            Me.Left = CInt(My.Computer.Screen.Bounds.Width / 2)
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = CInt(My.Computer.Screen.Bounds.Height / 2)
        End If

        ' The virtual screen's X and Y can be negative when a monitor sits left of or above the
        ' primary one, so the lower bound is that origin rather than 0.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        ' Without a licence the dialog only shows its data: nothing can be built.
        btnApply.Enabled = Not LicenseExpired
        btnOk.Enabled = Not LicenseExpired

        ' Setting SelectedIndex and Text below raises change events; with this flag set, the
        ' validators ignore them.
        m_bOnInit = True
        ComboNormative.Items.Add("Standard")
        ComboNormative.SelectedIndex = 0

        ComboThreadMode.Items.Add(My.Resources.MSG_ThreadRight)
        ComboThreadMode.Items.Add(My.Resources.MSG_ThreadLeft)
        ComboThreadMode.SelectedIndex = 0

        initComboChamfer()

        Dim dValue As Double
        ' Rounds to the shape's precision and writes a dot decimal, for example 11.9999 with
        ' precision 2 becomes "12". Assigning txtDiameter fires txtDiameter_TextChanged, which
        ' rebuilds the pitch list from this text.
        dValue = Math.Round(m_cBossThread.DiameterSelEdge, m_cBossThread.Precision)
        txtDiameter.Text = dValue.ToString().Replace(",", ".")
        ' Builds the pitch list from the selected edge's diameter, passing False as the third
        ' argument, the same value ToggleEditPitch passes when unchecked.
        populatePitchCombo(ComboPitch, m_cBossThread.DiameterSelEdge, False, m_cBossThread.EnglishUnit)

        ' In edit mode the shape supplies every value; for a new boss the last saved values are
        ' used and the label is fixed to "M".
        If m_bOnEdit Then
            UpdateDialog()
        Else
            getSettings()
            m_cBossThread.ThreadLabel = "M"
            If ToggleCallout.Checked Then
                txtCallout.Text = elaborateCalloutString()
            Else
                txtCallout.Text = ""
            End If
        End If

        m_bOnInit = False

    End Sub

    ''' <summary>
    ''' When the dialog regains focus, the boss is selected again in the scene unless it is already
    ''' the first selected shape, compared by reference.
    ''' </summary>
    Private Sub dlgBossThread_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        If m_cBossThread.IShape Is Nothing = False Then
            Dim colSelectedItems As Object = m_cBossThread.IShape.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectedItem_Shape)
            If colSelectedItems.count > 0 Then
                If colSelectedItems.item(1) Is m_cBossThread.IShape = False Then
                    SelectShapeInScene(m_cBossThread.IShape)
                End If
            Else
                SelectShapeInScene(m_cBossThread.IShape)
            End If
        End If
    End Sub


    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Choosing a length refreshes the callout and validates; typing (the TextChanged handler
    ''' below) refreshes only the callout.
    ''' </summary>
    Private Sub ComboLength_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboLength.SelectedIndexChanged
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If

        verifyBossLength()
    End Sub

    Private Sub ComboLength_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboLength.TextChanged
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If
    End Sub

    Private Sub ComboPitch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPitch.SelectedIndexChanged
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If
    End Sub

    Private Sub ComboPitch_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboPitch.TextUpdate
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If
    End Sub

    ''' <summary>
    ''' Unchecking leaves the current callout text in place; only checking regenerates it.
    ''' </summary>
    Private Sub ToggleCallout_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleCallout.CheckedChanged
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If
    End Sub

    Private Sub toggleCalloutP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles toggleCalloutP.CheckedChanged
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If
    End Sub

    Private Sub ToggleCalloutH_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleCalloutH.CheckedChanged
        If ToggleCallout.Checked Then
            txtCallout.Text = elaborateCalloutString()
        End If
    End Sub


    ''' <summary>
    ''' The preview image index follows the combo order set in initComboChamfer (0 none, 1 top), so
    ''' ImageListPreview needs at least as many images as the combo has items.
    ''' </summary>
    Private Sub ComboChamfer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboChamfer.SelectedIndexChanged
        picPreview.Image = ImageListPreview.Images(ComboChamfer.SelectedIndex)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' Shows licence information for the licence file in the application folder, with a
        ' major.minor.revision version string.
        Dim cIPROLic As New IPROMain.IPROLic(m_cBossThread.IZBaseApp)
        cIPROLic.showInformations(GetAppFolder() & "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        cIPROLic = Nothing
    End Sub

    ''' <summary>
    ''' Saves the dialog to the registry first, then copies each field into the shape. Commas become
    ''' dots because Val reads only a dot as the decimal point and stops at the first character it
    ''' cannot read: "12,5" gives 12.5, and "abc" gives 0.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        saveSettings()
        m_cBossThread.Length = Val(ComboLength.Text.Replace(",", "."))
        m_cBossThread.ThreadPitch = Val(ComboPitch.Text.Replace(",", "."))
        m_cBossThread.ChamferType = ComboChamfer.SelectedIndex
        m_cBossThread.isCallout = ToggleCallout.Checked
        m_cBossThread.Callout = txtCallout.Text
        m_cBossThread.PitchInCallout = toggleCalloutP.Checked
        m_cBossThread.LengthInCallout = ToggleCalloutH.Checked
        m_cBossThread.dblDiamRout = Val(ComboRunOutDiam.Text.Replace(",", "."))
        m_cBossThread.dblLenROut = Val(ComboRunOutLength.Text.Replace(",", "."))
        m_cBossThread.dblDiamCyl = Val(ComboCylDiam.Text.Replace(",", "."))
        m_cBossThread.dblLenCyl = Val(ComboCylLength.Text.Replace(",", "."))
        m_cBossThread.IsUserPitch = ToggleEditPitch.Checked
        m_cBossThread.ThreadMode = ComboThreadMode.SelectedIndex
        m_cBossThread.ThreadValue = "M "
        ' An empty or non-positive diameter falls back to the diameter of the selected edge.
        m_cBossThread.Diameter = Val(txtDiameter.Text.Replace(",", "."))
        If m_cBossThread.Diameter <= 0 Then
            m_cBossThread.Diameter = m_cBossThread.DiameterSelEdge
        End If
        ' The first Apply of a new boss creates it; later ones, and every Apply in edit mode,
        ' update it.
        If m_bOnEdit = True Then
            m_cBossThread.UpdateBossThreadType1()
        Else
            m_cBossThread.CreateBossThreadType1()
        End If

        m_bOnEdit = True

    End Sub

    ''' <summary>
    ''' OK runs the same Apply path with btnApply as sender, then closes.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        btnApply_Click(btnApply, New System.EventArgs())
        Me.Close()
    End Sub
#End Region

    ''' <summary>
    ''' Regenerates the callout even when ToggleCallout is unchecked, rebuilds the pitch list from
    ''' the typed diameter, and selects its first pitch. This runs during Load too, since it does
    ''' not check m_bOnInit.
    ''' </summary>
    Private Sub txtDiameter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDiameter.TextChanged

        txtCallout.Text = elaborateCalloutString()
        populatePitchCombo(ComboPitch, Val(txtDiameter.Text.Replace(",", ".")), False, m_cBossThread.EnglishUnit)
        If ComboPitch.Items.Count > 0 Then
            ComboPitch.SelectedIndex = 0
        End If

    End Sub

    Private Sub BtnSaveSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSaveSettings.Click

        Dim cDlg As New dlgSettingName
        Dim strName As String

        strName = ""
        ' Suggests a name such as "M12x30x1.75", taken from the raw diameter, length and pitch
        ' texts.
        strName = "M" & txtDiameter.Text & "x" & ComboLength.Text & "x" & ComboPitch.Text

        cDlg.txtSettingName.Text = strName

        If cDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strName = cDlg.txtSettingName.Text.Trim()
            If strName <> "" Then
                ' The settings list is reloaded only when the save reports success.
                If DataUtils.SaveBossThread1Settings(strName, Me) = True Then
                    DataUtils.populateComboSettings(ComboSettings, m_cBossThread.EnglishUnit)
                End If
            End If
        End If

    End Sub

    Private Sub ComboSettings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSettings.SelectedIndexChanged

        ' Entries with an ID that is not positive are not stored settings, so apply and delete
        ' stay disabled for them.
        Dim oInfo As SettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)
        Dim iIDSetting As Integer = oInfo.ID

        If iIDSetting > 0 Then
            btnApplySetting.Enabled = True
            btnDeleteSetting.Enabled = True
        Else
            btnApplySetting.Enabled = False
            btnDeleteSetting.Enabled = False
        End If

    End Sub
    Private Sub btnApplySetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApplySetting.Click
        Dim oInfo As SettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)
        Dim iIDSetting As Integer = oInfo.ID

        If iIDSetting > 0 Then
            ' Passes the form itself, so the stored values are written straight into this dialog's
            ' controls.
            DataUtils.GetBossThread1Settings(iIDSetting, Me, m_cBossThread.EnglishUnit)
        End If
    End Sub

    Private Sub btnDeleteSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteSetting.Click
        Dim oInfo As SettingInfo = CType(ComboSettings.SelectedItem, SettingInfo)
        Dim iIDSetting As Integer = oInfo.ID

        If iIDSetting > 0 Then
            ' Reloading the list loses the selection, so both buttons are disabled until a new
            ' entry is chosen.
            If (DataUtils.DeleteBossThread1Settings(iIDSetting, m_cBossThread.EnglishUnit)) Then
                DataUtils.populateComboSettings(ComboSettings, m_cBossThread.EnglishUnit)
                btnApplySetting.Enabled = False
                btnDeleteSetting.Enabled = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Refills the chamfer combo but keeps the earlier choice: no selection (-1) becomes 0, and an
    ''' index beyond the new item count falls back to 0.
    ''' </summary>
    Private Sub initComboChamfer()
        Dim iLastSelection As Integer
        iLastSelection = ComboChamfer.SelectedIndex
        If iLastSelection < 0 Then
            iLastSelection = 0
        End If

        ComboChamfer.Items.Clear()
        ComboChamfer.Items.Add(My.Resources.MSG_ChamferNone)
        ComboChamfer.Items.Add(My.Resources.MSG_ChamferTop)

        If iLastSelection < ComboChamfer.Items.Count Then
            ComboChamfer.SelectedIndex = iLastSelection
        Else
            ComboChamfer.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Builds "M" plus the diameter, then the pitch and then the length when their toggles are
    ''' checked, each joined with " x ". For example, diameter "12.0", pitch "1.75" and length "30"
    ''' give "M12 x 1.75 x 30". Trim removes the space from "M ".
    ''' </summary>
    Private Function elaborateCalloutString() As String
        Dim strHead As String
        Dim strBody As String
        Dim strLength As String
        Dim strPitch As String

        strPitch = ""
        strLength = ""
        strBody = ""
        strHead = ""

        strHead = "M "
        strBody = getStringValue(txtDiameter.Text)
        If ToggleCalloutH.Checked = True Then
            strLength = " x " & getStringValue(ComboLength.Text)
        End If
        If toggleCalloutP.Checked = True Then
            strPitch = " x " & getStringValue(ComboPitch.Text)
        End If
        elaborateCalloutString = strHead.Trim() & strBody & strPitch & strLength
    End Function

    ''' <summary>
    ''' Drops a fractional part that reads as zero. It splits at the first comma, or else at the
    ''' first dot: "12.00" and "12." give "12", while "12.50" stays as it is, because Val("50") is
    ''' not 0.
    ''' </summary>
    Private Function getStringValue(ByVal strInput As String) As String
        Dim i As Integer
        getStringValue = strInput
        i = InStr(1, strInput, ",")
        If i = 0 Then
            i = InStr(1, strInput, ".")
        End If
        If i > 0 Then
            If Val(Mid(strInput, i + 1)) = 0 Then
                getStringValue = Mid(strInput, 1, i - 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies the shape's stored values into the controls. Assigning txtDiameter rebuilds the pitch
    ''' list and selects its first entry, so the stored pitch is written afterwards to win.
    ''' </summary>
    Private Sub UpdateDialog()

        txtDiameter.Text = Math.Round(m_cBossThread.Diameter, m_cBossThread.Precision).ToString().Replace(",", ".")
        ToggleCallout.Checked = m_cBossThread.isCallout
        ToggleCalloutH.Checked = m_cBossThread.LengthInCallout
        toggleCalloutP.Checked = m_cBossThread.PitchInCallout
        ComboChamfer.SelectedIndex = m_cBossThread.ChamferType
        ' These numbers are turned into text through the current culture, so they may show a comma
        ' decimal; every reader replaces commas before calling Val.
        ComboRunOutDiam.Text = m_cBossThread.dblDiamRout
        ComboRunOutLength.Text = m_cBossThread.dblLenROut
        ComboCylDiam.Text = m_cBossThread.dblDiamCyl
        ComboCylLength.Text = m_cBossThread.dblLenCyl
        ToggleEditPitch.Checked = m_cBossThread.IsUserPitch

        ComboLength.Text = m_cBossThread.Length.ToString().Replace(",", ".")
        ComboPitch.Text = m_cBossThread.ThreadPitch.ToString().Replace(",", ".")

        ' Set after the toggles, whose handlers overwrite txtCallout with a generated string, so
        ' that the stored callout is what remains.
        If ToggleCallout.Checked Then
            txtCallout.Text = m_cBossThread.Callout
        Else
            txtCallout.Text = ""
        End If


        ComboThreadMode.SelectedIndex = m_cBossThread.ThreadMode

    End Sub


    ''' <summary>
    ''' Loads the last used values from the registry, and builds defaults in page units from
    ''' millimetre values when nothing is stored.
    ''' </summary>
    Private Sub getSettings()
        Try


            ' The diameter is read first, because the run-out and cylinder diameter defaults are
            ' derived from it.
            txtDiameter.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "Diameter", txtDiameter.Text)
            ComboLength.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "Length", MillimetersToPageUnits(m_cBossThread.Page, 100))
            ' The defaults are millimetres in page units: the run-out diameter is 4 mm below the
            ' diameter, for example 12 gives 8 in a scene in mm. Any exception ends the whole
            ' block, and the remaining fields keep their current values.
            ComboRunOutDiam.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "DiamRunOut", Val(Val(txtDiameter.Text) - MillimetersToPageUnits(m_cBossThread.Page, 4)))
            ComboRunOutLength.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "LenRunOut", MillimetersToPageUnits(m_cBossThread.Page, 2))
            ComboCylDiam.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "DiamCyl", txtDiameter.Text)
            ComboCylLength.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "LenCyl", MillimetersToPageUnits(m_cBossThread.Page, 50))
            ComboPitch.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "Pitch", ComboPitch.Text)

            ' Stored by saveSettings as CInt of a Boolean, so True is saved as -1 and False as 0,
            ' and the string is converted back to Boolean here.
            ToggleCallout.Checked = GetSetting("IronPROXT-BossThread1", "BossThread", "HasCallout", "")
            ToggleCalloutH.Checked = GetSetting("IronPROXT-BossThread1", "BossThread", "HasCalloutH", "")
            toggleCalloutP.Checked = GetSetting("IronPROXT-BossThread1", "BossThread", "HasCalloutP", "")
            ' The saved callout replaces the generated one only when it is not blank and the
            ' callout toggle is checked.
            If GetSetting("IronPROXT-BossThread1", "BossThread", "CalloutString", "").Replace(",", ".").Trim() <> "" Then
                If ToggleCallout.Checked Then
                    txtCallout.Text = GetSetting("IronPROXT-BossThread1", "BossThread", "CalloutString", "").Replace(",", ".")
                End If
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Saves under the same application and section names that Load and getSettings read. Any
    ''' exception is swallowed, so Apply goes on even if the registry write fails.
    ''' </summary>
    Private Sub saveSettings()
        Try
            SaveSetting("IronPROXT-BossThread1", "Dialog", "Top", Me.Top)
            SaveSetting("IronPROXT-BossThread1", "Dialog", "Left", Me.Left)

            SaveSetting("IronPROXT-BossThread1", "BossThread", "Diameter", txtDiameter.Text)
            SaveSetting("IronPROXT-BossThread1", "BossThread", "Length", ComboLength.Text)
            SaveSetting("IronPROXT-BossThread1", "BossThread", "DiamRunOut", ComboRunOutDiam.Text)
            SaveSetting("IronPROXT-BossThread1", "BossThread", "LenRunOut", ComboRunOutLength.Text)
            SaveSetting("IronPROXT-BossThread1", "BossThread", "DiamCyl", ComboCylDiam.Text)
            SaveSetting("IronPROXT-BossThread1", "BossThread", "LenCyl", ComboCylLength.Text)

            SaveSetting("IronPROXT-BossThread1", "BossThread", "Pitch", ComboPitch.Text)
            SaveSetting("IronPROXT-BossThread1", "BossThread", "HasCallout", CInt(ToggleCallout.Checked))
            SaveSetting("IronPROXT-BossThread1", "BossThread", "HasCalloutH", CInt(ToggleCalloutH.Checked))
            SaveSetting("IronPROXT-BossThread1", "BossThread", "HasCalloutP", CInt(toggleCalloutP.Checked))
            SaveSetting("IronPROXT-BossThread1", "BossThread", "CalloutString", txtCallout.Text)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ignores changes made while Load fills the form; changes after that validate the run-out
    ''' diameter.
    ''' </summary>
    Private Sub ComboRunOutDiam_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboRunOutDiam.TextChanged
        If m_bOnInit = True Then
            Return
        End If
        verifyRunOutDiameter()
    End Sub

    ''' <summary>
    ''' The run-out diameter must be positive and strictly below both the thread diameter and the
    ''' cylinder diameter. The buttons are first reset to the licence state, so correcting the value
    ''' enables them again. For example, diameter 12, cylinder 12 and run-out 8 pass, while run-out
    ''' 12 fails.
    ''' </summary>
    Private Sub verifyRunOutDiameter()
        Dim dRunOutDiam As Double
        Dim dDiam As Double
        Dim dBodyDiam As Double

        If m_bOnInit Then
            Return
        End If

        dRunOutDiam = Val(ComboRunOutDiam.Text.Replace(",", "."))
        dDiam = Val(txtDiameter.Text.Replace(",", "."))
        dBodyDiam = Val(ComboCylDiam.Text.Replace(",", "."))

        ErrorProvider.SetError(ComboRunOutDiam, "")
        btnApply.Enabled = Not LicenseExpired
        btnOk.Enabled = Not LicenseExpired

        ' Or evaluates both comparisons; either one failing marks the field.
        If dRunOutDiam >= dDiam Or dRunOutDiam >= dBodyDiam Then
            ErrorProvider.SetError(ComboRunOutDiam, My.Resources.MSG_RunOutDiamGreatherThanDiam)
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If

        ' When both checks fail, this message replaces the one above.
        If (dRunOutDiam <= 0) Then
            ErrorProvider.SetError(ComboRunOutDiam, My.Resources.MSG_WrongValue)
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Handles both the run-out length and the cylinder length, since verifyBossLength checks them
    ''' together with the thread length.
    ''' </summary>
    Private Sub ComboRunOutLength_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboRunOutLength.TextChanged, ComboCylLength.TextChanged

        If m_bOnInit = True Then
            Return
        End If

        verifyBossLength()

    End Sub

    ''' <summary>
    ''' The run-out length must be at least 2 mm (in page units), and the cylinder and thread
    ''' lengths must be greater than 0. Empty fields read as 0 and fail.
    ''' </summary>
    Private Sub verifyBossLength()

        If m_bOnInit Then
            Return
        End If

        ErrorProvider.SetError(ComboLength, "")
        ErrorProvider.SetError(ComboRunOutLength, "")
        ErrorProvider.SetError(ComboCylLength, "")

        Dim dRunOutLength As Double
        Dim dCylinderLength As Double
        Dim dLength As Double

        dRunOutLength = Val(ComboRunOutLength.Text.Replace(",", "."))

        dCylinderLength = Val(ComboCylLength.Text.Replace(",", "."))
        dLength = Val(ComboLength.Text.Replace(",", "."))


        btnApply.Enabled = Not LicenseExpired
        btnOk.Enabled = Not LicenseExpired

        ' The minimum is 2 mm converted to page units, for example 2 in a millimetre scene.
        If (dRunOutLength < MillimetersToPageUnits(m_cBossThread.Page, 2)) Then
            ErrorProvider.SetError(ComboRunOutLength, My.Resources.MSG_WrongValue)
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If


        If dCylinderLength <= 0 Then
            ErrorProvider.SetError(ComboCylLength, My.Resources.MSG_WrongValue)
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If

        If dLength <= 0 Then
            ErrorProvider.SetError(ComboLength, My.Resources.MSG_WrongValue)
            btnApply.Enabled = False
            btnOk.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the pitch list from the selected edge's diameter, passing True when the user may
    ''' choose the pitch, and enables the pitch combo only in that case.
    ''' </summary>
    Private Sub ToggleEditPitch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleEditPitch.CheckedChanged
        If ToggleEditPitch.Checked = False Then
            populatePitchCombo(ComboPitch, m_cBossThread.DiameterSelEdge, False, m_cBossThread.EnglishUnit)
        Else
            populatePitchCombo(ComboPitch, m_cBossThread.DiameterSelEdge, True, m_cBossThread.EnglishUnit)
        End If
        ComboPitch.Enabled = ToggleEditPitch.Checked
    End Sub

    ''' <summary>
    ''' Has no m_bOnInit check of its own; verifyBossLength returns early by itself while Load runs.
    ''' </summary>
    Private Sub ComboRunOutLength_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboRunOutLength.TextChanged, ComboCylLength.TextChanged
        verifyBossLength()
    End Sub


End Class
