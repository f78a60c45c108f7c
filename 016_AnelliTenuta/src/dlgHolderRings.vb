''' <summary>
''' Provides a Windows Forms dialog that inserts a holder ring into the CAD scene or edits an
''' existing one, filling its combos from per-norm library data files. On load it restores the
''' window position and stored settings, then either rebuilds a new part from the stored choices
''' (optionally matching the placement's edge diameter) or copies the edited component's values into
''' the controls. Choices cascade from norm to normative list, shaft diameters, ring diameters and
''' finally the code text, each step refilling the next combo. Apply uses GetUpdateMode to choose
''' between rebuilding the part and rewriting only its BOM fields, saves the settings and switches
''' the dialog to edit mode. Closing the dialog while still in insertion mode deletes the part
''' created on load, and activation keeps the scene selection on the dialog's part.
''' </summary>
Public Class dlgHolderRings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Win32 calls used to give the host application's main window the focus and to post a key
    ''' message to it; the handle comes from the host's HWND property.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer
    Private Declare Function apiPostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer

    ''' <summary>
    ''' Standard Win32 key message identifiers for the PostMessage call.
    ''' </summary>
    Const WM_KEYDOWN = &H100
    Const WM_KEYUP = &H101

    ''' <summary>
    ''' False while a freshly inserted part is being set up, true when editing an existing ring or
    ''' after the first Apply; it decides how Load fills the controls and whether closing deletes
    ''' the part.
    ''' </summary>
    Private m_bOnEdit As Boolean
    ''' <summary>
    ''' True during Load so the custom combos' TextChanged handlers do not write into grid cells
    ''' while the controls are being filled.
    ''' </summary>
    Private m_bOnInit As Boolean
    ''' <summary>
    ''' Index of the selected norm in ComboNorma, used to resolve the library data folder. The
    ''' family is set to 0 on load, and the component type is 1-based: getHRingImage receives it
    ''' minus one.
    ''' </summary>
    Private m_iIDNorma As Integer
    Private m_iIDFamily As Integer
    Private m_iIDComponent As Integer
    ''' <summary>
    ''' Set by the caller before the form is shown, because Load reads it to hide the data tab and
    ''' force a custom part number.
    ''' </summary>
    Private m_bLicenseExpired As Boolean
    ''' <summary>
    ''' Insertion data: its parent, position and rotation place a new part, and its EdgeDiameter
    ''' drives the automatic shaft search; Load checks it for Nothing before that search.
    ''' </summary>
    Private m_cPlacement As Placement

    ''' <summary>
    ''' The scene shape being configured; in insertion mode updateComponent creates it on load, and
    ''' Activated may swap it for another selected ring in edit mode.
    ''' </summary>
    Private m_objShapePart As Object
    ''' <summary>
    ''' Refreshed after every update and updateDialog; btnInfo_Click takes the application from it.
    ''' </summary>
    Private m_cIZElement As interop.ICApiIronCAD.IZElement
    ''' <summary>
    ''' Component data written to and read from the part; created by updateComponent when absent and
    ''' rebuilt from the shape when another ring is selected.
    ''' </summary>
    Private m_cCompToEdit As AnTenuta

    ''' <summary>
    ''' Sets the active language before the designer code builds the controls.
    ''' </summary>
    Public Sub New()

        ' L'istruzione che segue è richiesta da Progettazione Windows Form.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Public Property OnEdit() As Boolean
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
        Get
            Return m_bOnEdit
        End Get
    End Property
    ''' <summary>
    ''' Like the other write-only properties, it must be set before the form is shown, since Load
    ''' reads the field.
    ''' </summary>
    Public WriteOnly Property LicenseExpired() As Boolean
        Set(ByVal value As Boolean)
            m_bLicenseExpired = value
        End Set
    End Property
    Public WriteOnly Property Placement() As Placement
        Set(ByVal value As Placement)
            m_cPlacement = value
        End Set

    End Property
    ''' <summary>
    ''' The value is stored in an AnTenuta field, so anything that is not an AnTenuta fails the
    ''' runtime conversion.
    ''' </summary>
    Public WriteOnly Property ComponentToEdit() As Object
        Set(ByVal value As Object)
            m_cCompToEdit = value
        End Set
    End Property
    Public WriteOnly Property PartToEdit() As Object
        Set(ByVal value As Object)
            m_objShapePart = value
        End Set

    End Property

    Private Sub dlgHRings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '###START INIT#####################################
        ToggleTriBall.Checked = (Val(GetSetting("IronPROXT-HRings", "Dialog", "TriBall", CStr(1))) <> 0)

        ' The window position is restored from stored settings and defaults to the current
        ' position; Val turns the stored text into a number.
        Me.Top = Val(GetSetting("IronPROXT-HRings", "Dialog", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-HRings", "Dialog", "Left", CStr(Me.Left)))

        ' A stored position beyond the right or bottom of the virtual screen moves to half the
        ' primary screen size, so a position saved on a missing monitor still lands on screen; for
        ' example, a Left of 3000 with a 1920-wide virtual and primary screen becomes 960.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        ' Positions left of or above the virtual screen's origin snap to that origin.
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If
        Try
            ' The custom-title combo is filled before the grid is initialised.
            DataUtils.populateGridComboWithCustomNames(ComboCustomTitles)

            ' Family 0 and component type 1 are the defaults that getSettings or updateDialog may
            ' replace; the init flag keeps the grid editors quiet meanwhile.
            m_iIDFamily = 0
            m_iIDComponent = 1
            m_bOnInit = True

            initGridCustom()
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_AUTO)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM1)
            ComboPNMode.Items.Add(My.Resources.SN_PARTNUMBER_CUSTOM2)
            ' Automatic part numbering is the default; with an expired licence it is switched to
            ' index 1 below, which enables both description and part number.
            ComboPNMode.SelectedIndex = 0

            If m_bLicenseExpired Then
                TabData.Visible = False
                PanelLicExpired.Left = 0
                PanelLicExpired.Visible = True
                ComboPNMode.SelectedIndex = 1
                btnTriBall.Enabled = False
                Dim sLicName As String = "IronPROXT"
                If Utils.IsICMechanical() Then sLicName = "IronCAD-Mechanical"
                ' The label text holds a %s placeholder that receives the licence name.
                lblLicExpired.Text = lblLicExpired.Text.Replace("%s", sLicName)
            End If
            ' Everything that builds or reads a part runs only when the norm list could be filled.
            ' Selecting index 0 raises ComboNorma_SelectedIndexChanged, which fills the normative
            ' list.
            If DataUtils.populateComboNorme(ComboNorma) Then
                ComboNorma.SelectedIndex = 0
                If Not m_bOnEdit Then
                    ' The normative handler is called directly because SelectedIndexChanged is not
                    ' raised when getSettings restores the index that was already selected, and
                    ' the diameter lists still have to be filled.
                    getSettings()
                    ComboNormative_SelectedIndexChanged(Nothing, Nothing)
                    If Not m_cPlacement Is Nothing Then
                        ' The automatic toggle appears only for a placement with a positive edge
                        ' diameter; ComboNormative_SelectedIndexChanged repeats the search only
                        ' while it is visible and checked.
                        If Not m_bOnEdit And m_cPlacement.EdgeDiameter > 0 Then
                            ToggleAuto.Visible = True
                            Call searchMisuraAuto()
                        End If
                    End If
                    ' In insertion mode this creates the part at the placement, unless the caller
                    ' passed one through PartToEdit.
                    updateComponent()
                Else 'Gestione Modifica Componente
                    updateDialog()
                End If
            End If
            Utils.SelectShapeInScene(m_objShapePart)
            ' For a new, licensed part the TriBall action is started at once.
            If Not m_bLicenseExpired And Not m_bOnEdit Then btnTriBall_Click(Nothing, Nothing)
            m_bOnInit = False
        Catch ex As Exception
            ' After any initialisation failure Apply, OK and TriBall are disabled, so no part can
            ' be changed; Cancel still closes the dialog.
            MessageBox.Show(My.Resources.MSG_INIT_ERROR, "IPROHolderRings", MessageBoxButtons.OK, MessageBoxIcon.Error)
            btnApply.Enabled = False
            btnOk.Enabled = False
            btnTriBall.Enabled = False
        End Try
    End Sub

    Private Sub dlgHRings_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The page is captured first because the references are cleared below while the focus code
        ' still needs it.
        Dim objDoc As Object
        If (m_objShapePart Is Nothing) Then Exit Sub
        objDoc = m_objShapePart.page
        ' Still in insertion mode means Apply was never pressed, so the part created on load is
        ' deleted and the scene is left as before; OK sets edit mode through Apply before closing,
        ' which keeps the part.
        If Not m_bOnEdit Then
            If Not m_objShapePart Is Nothing Then
                Try
                    Dim cSU As New ICAOCommon.SceneUtils
                    cSU.DeleteShape(m_objShapePart)
                    cSU = Nothing
                    m_cCompToEdit = Nothing
                    m_cPlacement = Nothing
                    m_objShapePart = Nothing
                    m_cIZElement = Nothing
                    Utils.ResetInteractor(objDoc)
                Catch ex As Exception

                End Try
            End If
        End If
        Try
            Dim lHWND As Integer
            ' Focus goes back to the host window, and the interactor is reset only when the
            ' TriBall toggle is off. Errors are ignored so that closing always completes.
            lHWND = objDoc.application.HWND
            apiSetFocus(lHWND)
            If Not ToggleTriBall.Checked Then Utils.ResetInteractor(objDoc)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs on activation and whenever the mouse enters the form, keeping the scene selection on
    ''' the dialog's part.
    ''' </summary>
    Private Sub dlgHRings_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, Me.MouseEnter
        If m_objShapePart Is Nothing Then Exit Sub
        Dim objPartActive As Object
        Dim objDoc As Object
        objDoc = m_objShapePart.application.activepage
        ' In edit mode, selecting another holder ring in the scene switches the dialog to it: a
        ' new component is read from that shape and the controls are refilled. Any other
        ' selection, or none, reselects the dialog's own part.
        If m_bOnEdit Then
            If objDoc.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectionShape).Count > 0 Then
                ' The selection collection is 1-based, so Item(1) is the first selected shape.
                objPartActive = objDoc.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectionShape).Item(1)
                ' The empty branch means the dialog's part is already selected and nothing is
                ' done.
                If objPartActive Is m_objShapePart Then
                Else
                    If Utils.isAnIronPROHolderRing(objPartActive) Then
                        m_objShapePart = objPartActive
                        m_cCompToEdit = Nothing
                        m_cCompToEdit = New AnTenuta(m_objShapePart)
                        updateDialog()
                    Else
                        Try
                            Utils.SelectShapeInScene(m_objShapePart)
                        Catch ex As Exception
                            ' If the part can no longer be selected, for example because it was
                            ' removed from the scene, the dialog closes.
                            Me.Close()
                        End Try

                    End If
                End If
            Else
                Try
                    Utils.SelectShapeInScene(m_objShapePart)
                Catch ex As Exception
                    Me.Close()
                End Try

            End If
        Else
            ' In insertion mode the dialog never switches parts; it only reselects its own part
            ' when the selection is empty or different.
            Try
                If objDoc.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectionShape).Count = 0 Then
                    Utils.SelectShapeInScene(m_objShapePart)
                Else
                    If objDoc.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.eyeSelectionShape).Item(1) Is m_objShapePart Then
                    Else
                        Utils.SelectShapeInScene(m_objShapePart)
                    End If
                End If
            Catch ex As Exception
                Me.Close()
            End Try

        End If
    End Sub

    Private Sub ToggleTriBall_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToggleTriBall.CheckedChanged
        ' Load treats any non-zero stored value as checked.
        SaveSetting("IronPROXT-HRings", "Dialog", "TriBall", CStr(Val(ToggleTriBall.Checked)))
    End Sub

    ''' <summary>
    ''' One handler serves all three ring-type radio buttons.
    ''' </summary>
    Private Sub OptHRing_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptHRing1.CheckedChanged, OptHRing2.CheckedChanged, OptHRing3.CheckedChanged
        Dim opt As RadioButton
        opt = CType(sender, RadioButton)

        ' Only the button that became checked on a created control acts, so the unchecking of the
        ' previous button and designer initialisation are ignored. Its Tag holds the component
        ' type, and its image is copied to the drop button before the normative list is refilled
        ' for that type.
        If opt.Created Then
            If opt.Checked Then
                m_iIDComponent = Val(opt.Tag)
                dropBtnHRing.Appearance.Image = opt.Image
                dropBtnHRing.Tag = opt.Tag
                populateComboNormative()
                dropBtnHRing.CloseUp()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInfo.Click
        ' m_cIZElement must already be set by updateComponent or updateDialog. The version string
        ' uses major, minor and revision, leaving out the build number.
        Dim lic As New IPROMain.IPROLic(m_cIZElement.Application)
        lic.showInformations(Utils.GetAppFolder() + "\IronPROXT.lic", My.Application.Info.Title, My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision)
        lic = Nothing
    End Sub

    Private Sub ComboNorma_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNorma.SelectedIndexChanged
        ' The norm ID is simply the combo index; refilling the normative list cascades into the
        ' diameter combos.
        m_iIDNorma = ComboNorma.SelectedIndex
        populateComboNormative()
        Dim strFolder As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        If Not strFolder.EndsWith("\") Then strFolder = strFolder + "\"
        Dim strINIFile As String = Utils.GetLibraryINIFile(0)
        ' The INI path for family 0 is kept in the tooltip so StatusLabel_Click can open the same
        ' file.
        StatusLabel.ToolTipText = strFolder & strINIFile
    End Sub

    Private Sub ComboNormative_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboNormative.SelectedIndexChanged
        ' The shaft list is refilled first so the automatic search can choose among the new
        ' diameters.
        populateComboShaftDiameter()

        Dim o As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        StatusLabel.Text = o.Description
        If ToggleAuto.Visible = True And ToggleAuto.Checked Then searchMisuraAuto()
        Try
            Dim strNormeFolder As String = Utils.GetLibraryDataFolder(m_iIDNorma)
            If Not strNormeFolder.EndsWith("\") Then strNormeFolder = strNormeFolder + "\"
            Dim strCompFolder As String = Utils.GetLibraryCompFolder(m_iIDFamily)
            Dim strDataFile As String = strNormeFolder & strCompFolder & o.FileDim
            ' The data file path is kept in the tooltip for StatusLabelDatFile_Click; any failure
            ' building it is ignored and the previous tooltip remains.
            StatusLabelDatFile.ToolTipText = strDataFile
        Catch ex As Exception

        End Try

    End Sub

    Private Sub StatusLabelDatFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabelDatFile.Click
        If My.Computer.FileSystem.FileExists(StatusLabelDatFile.ToolTipText) Then
            Try
                Dim proc As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                proc.Arguments = StatusLabelDatFile.ToolTipText
                ' The runas verb asks for elevation so Notepad can save files in protected
                ' folders; a refused elevation or a missing Notepad is ignored.
                proc.Verb = "runas"
                System.Diagnostics.Process.Start(proc)
            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Opens the norm's INI file in Notepad, rebuilding the same path that
    ''' ComboNorma_SelectedIndexChanged puts in the tooltip.
    ''' </summary>
    Private Sub StatusLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusLabel.Click
        Dim strFolder As String = ""
        strFolder = Utils.GetLibraryDataFolder(m_iIDNorma)
        If Not strFolder.EndsWith("\") Then strFolder = strFolder + "\"
        Dim strINIFile As String = Utils.GetLibraryINIFile(0)

        If My.Computer.FileSystem.FileExists(strFolder & strINIFile) Then
            Try
                Dim proc As New System.Diagnostics.ProcessStartInfo("notepad.exe")
                proc.Arguments = strFolder & strINIFile
                proc.Verb = "runas"
                System.Diagnostics.Process.Start(proc)
            Catch ex As Exception

            End Try

        End If
    End Sub

    Private Sub ComboDiamShaft_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDiamShaft.SelectedIndexChanged
        ' A shaft change refills the ring diameters available for that shaft, then looks up the
        ' code for the new pair.
        populateComboTorusDiameter()
        txtCode.Text = GetCodeValue()
    End Sub


    Private Sub ComboDiamTorus_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDiamRing.SelectedIndexChanged
        txtCode.Text = GetCodeValue()
    End Sub

    Private Sub TogglePNPrefix_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TogglePNPrefix.CheckedChanged
        txtBOMPrefix.Enabled = TogglePNPrefix.Checked
    End Sub

    Private Sub ComboPNMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboPNMode.SelectedIndexChanged
        ' Modes: 0 locks both fields, 1 enables both, 2 only the description and 3 only the part
        ' number. Locked fields are greyed out.
        If ComboPNMode.SelectedIndex = 0 Then 'Auto
            txtDescr.Enabled = False
            txtPN.Enabled = False
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 1 Then 'Custom
            txtDescr.Enabled = True
            txtPN.Enabled = True
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.White
        ElseIf ComboPNMode.SelectedIndex = 2 Then 'Only Descr Custom
            txtDescr.Enabled = True
            txtPN.Enabled = False
            txtDescr.BackColor = Color.White
            txtPN.BackColor = Color.WhiteSmoke
        ElseIf ComboPNMode.SelectedIndex = 3 Then 'Only Part Number Custom
            txtDescr.Enabled = False
            txtPN.Enabled = True
            txtDescr.BackColor = Color.WhiteSmoke
            txtPN.BackColor = Color.White
        End If
    End Sub

    Private Sub ToggleAuto_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleAuto.CheckedChanged
        ' Switching auto on repeats the search; switching it off only unlocks the shaft combo and
        ' keeps the current choice.
        If ToggleAuto.Checked = True Then
            searchMisuraAuto()
        Else
            ComboDiamShaft.Enabled = True
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Apply runs first and sets edit mode, so the FormClosing handler keeps the part instead
        ' of deleting it.
        btnApply_Click(btnApply, New System.EventArgs)
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' After the first Apply the dialog works in edit mode: later Applies update the same part
        ' and closing no longer deletes it.
        updateComponent()
        m_bOnEdit = True
        saveSettings()
    End Sub

    ''' <summary>
    ''' The combo edits the grid cell stored in its Tag; nothing is written while loading or when no
    ''' cell is attached.
    ''' </summary>
    Private Sub ComboCustomValues_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomValues.TextChanged
        If m_bOnInit Then Exit Sub
        Dim cellActive As DataGridViewCell
        cellActive = CType(ComboCustomValues.Tag, DataGridViewCell)
        If Not cellActive Is Nothing Then cellActive.Value = ComboCustomValues.Text
    End Sub

    Private Sub ComboCustomTitles_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCustomTitles.TextChanged
        If m_bOnInit Then Exit Sub
        Dim cellActive As DataGridViewCell
        cellActive = CType(ComboCustomTitles.Tag, DataGridViewCell)
        If Not cellActive Is Nothing Then cellActive.Value = ComboCustomTitles.Text
    End Sub

    Private Sub GridCustomData_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCustom.Leave
        GridCustom.ClearSelection()
    End Sub

    Private Sub GridCustomData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridCustom.CellEnter

    End Sub

    Private Sub btnTriBall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTriBall.Click
        Dim hwnd As Integer
        ' The host window is focused first so the posted key-down message, key code 121, reaches
        ' it; lParam is passed as an empty string.
        hwnd = m_objShapePart.application.HWND
        apiSetFocus(hwnd)
        apiPostMessage(hwnd, WM_KEYDOWN, 121, "")
    End Sub

    ''' <summary>
    ''' The grid has two fill columns, titles greyed, and 25 fixed rows users cannot add to;
    ''' updateDialog adds rows in blocks of five when a component has more entries.
    ''' </summary>
    Private Sub initGridCustom()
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
            .Rows.Add(25)
            .Columns(0).Name = My.Resources.CUSTOM_NAME
            .Columns(1).Name = My.Resources.CUSTOM_VALUE
            .ClearSelection()
            .Refresh()
        End With
        On Error GoTo 0
    End Sub

    Private Sub populateComboNormative()
        Dim strNormeFolder As String = Utils.GetLibraryDataFolder(m_iIDNorma)
        If Not strNormeFolder.EndsWith("\") Then strNormeFolder = strNormeFolder + "\"
        ' The normative list comes from the family INI in the selected norm's folder, filtered by
        ' the current component type.
        Dim strCompINI As String = Utils.GetLibraryINIFile(m_iIDFamily)
        Dim strINIFile As String = strNormeFolder & strCompINI

        ' Selecting index 0 raises ComboNormative_SelectedIndexChanged and so refills the diameter
        ' lists; when population fails, the selection is left unchanged.
        If DataUtils.populateComboNormative(strINIFile, m_iIDComponent, ComboNormative) Then
            ComboNormative.SelectedIndex = 0
        End If
    End Sub

    Private Sub populateComboShaftDiameter()
        Dim strNormeFolder As String
        Dim strCompFolder As String
        Dim strDatabaseFile As String


        strNormeFolder = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(m_iIDFamily)
        If Not strNormeFolder.EndsWith("\") Then strNormeFolder = strNormeFolder + "\"
        ' A leading backslash is dropped so the folders join cleanly: a data folder D:\Lib and a
        ' component folder \Comp\ give D:\Lib\Comp\ followed by FileDim.
        If strCompFolder.StartsWith("\") Then strCompFolder = strCompFolder.Substring(1)

        Dim oRecordTmp As NormativeData
        oRecordTmp = CType(ComboNormative.SelectedItem, NormativeData)
        strDatabaseFile = strNormeFolder & strCompFolder & oRecordTmp.FileDim

        ' The current text is remembered so the same diameter can be reselected after the refill;
        ' for example 10 stays selected if the new list holds 10, otherwise index 0 is taken.
        Dim sValue As String = ""
        If Not ComboDiamShaft.SelectedItem Is Nothing Then
            sValue = ComboDiamShaft.SelectedItem.ToString
        End If
        Dim iPos As Integer
        If DataUtils.populateComboShaftDiameter(strDatabaseFile, ComboDiamShaft) Then
            If sValue <> "" Then
                ' FindString is a prefix match, so the first item starting with the remembered
                ' text is chosen.
                iPos = ComboDiamShaft.FindString(sValue)
                If iPos >= 0 Then
                    ComboDiamShaft.SelectedIndex = iPos
                Else
                    ComboDiamShaft.SelectedIndex = 0
                End If
            Else
                ComboDiamShaft.SelectedIndex = 0
            End If
        End If
    End Sub

    Private Sub populateComboTorusDiameter()
        Dim strNormeFolder As String
        Dim strCompFolder As String
        Dim strDatabaseFile As String


        strNormeFolder = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(m_iIDFamily)
        If Not strNormeFolder.EndsWith("\") Then strNormeFolder = strNormeFolder + "\"
        If strCompFolder.StartsWith("\") Then strCompFolder = strCompFolder.Substring(1)

        Dim oRecordTmp As NormativeData
        oRecordTmp = CType(ComboNormative.SelectedItem, NormativeData)
        strDatabaseFile = strNormeFolder & strCompFolder & oRecordTmp.FileDim

        Dim sValue As String = ""
        If Not ComboDiamRing.SelectedItem Is Nothing Then
            sValue = ComboDiamRing.SelectedItem.ToString()
        End If

        Dim iPos As Integer
        ' The ring list depends on the shaft item currently selected, so the shaft combo must be
        ' filled first.
        If DataUtils.populateComboTorusDiameter(strDatabaseFile, ComboDiamShaft.SelectedItem, ComboDiamRing) Then
            If sValue <> "" Then
                iPos = ComboDiamRing.FindString(sValue)
                If iPos >= 0 Then
                    ComboDiamRing.SelectedIndex = iPos
                Else
                    ComboDiamRing.SelectedIndex = 0
                End If
            Else
                ComboDiamRing.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the same data file path as the populate methods and asks for the code matching both
    ''' diameters and the ring index; the result goes into txtCode, which GetUpdateMode compares to
    ''' decide on a rebuild.
    ''' </summary>
    Private Function GetCodeValue() As String
        Dim strNormeFolder As String
        Dim strCompFolder As String
        Dim strDatabaseFile As String

        strNormeFolder = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(m_iIDFamily)
        If Not strNormeFolder.EndsWith("\") Then strNormeFolder = strNormeFolder + "\"
        If strCompFolder.StartsWith("\") Then strCompFolder = strCompFolder.Substring(1)

        Dim oRecordTmp As NormativeData
        oRecordTmp = CType(ComboNormative.SelectedItem, NormativeData)
        strDatabaseFile = strNormeFolder & strCompFolder & oRecordTmp.FileDim

        Return DataUtils.FindCodeUsingDiameters(strDatabaseFile, ComboDiamShaft.SelectedItem, ComboDiamRing.SelectedItem, ComboDiamRing.SelectedIndex)
    End Function

    Private Sub searchMisuraAuto()
        ' On success the shaft combo is locked. Setting ToggleAuto.Checked raises its handler only
        ' when the value changes, which repeats the search once with the same result; on failure
        ' the first shaft is chosen and unchecking merely unlocks the combo.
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
    ''' Requires m_cPlacement: the edge diameter is converted from page units to the data file's
    ''' unit and rounded to three decimals, so 12.00049 becomes 12 before the lookup.
    ''' </summary>
    Private Function getMisuraAuto(ByVal bMode As Boolean) As Boolean
        Dim strNormeFolder As String
        Dim strCompFolder As String
        Dim strDatabaseFile As String

        strNormeFolder = Utils.GetLibraryDataFolder(m_iIDNorma)
        strCompFolder = Utils.GetLibraryCompFolder(m_iIDFamily)
        If Not strNormeFolder.EndsWith("\") Then strNormeFolder = strNormeFolder + "\"
        If strCompFolder.StartsWith("\") Then strCompFolder = strCompFolder.Substring(1)

        Dim oRecordTmp As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        strDatabaseFile = strNormeFolder & strCompFolder & oRecordTmp.FileDim

        Dim oUnit As ICAOCommon.UnitUtils.ICUnit
        oUnit = DataUtils.GetUnitOfMeasure(strDatabaseFile)

        getMisuraAuto = False


        Dim dbVal As Double = Math.Round(Utils.ConvertFromPageUnitToUnit(m_cPlacement.Page, m_cPlacement.EdgeDiameter, oUnit), 3)
        Dim strValue As String = DataUtils.FindShaftDiameter(strDatabaseFile, dbVal, bMode)
        If strValue <> "" Then
            ' The value returned by the lookup must match a combo item exactly; otherwise the
            ' function returns False and the selection stays as it was.
            Dim iPos As Integer = ComboDiamShaft.FindStringExact(strValue)
            If iPos >= 0 Then
                ComboDiamShaft.SelectedIndex = iPos
                getMisuraAuto = True
            End If
        End If
    End Function

    ''' <summary>
    ''' The order matters: the norm index raises its handler, the component type and image are set,
    ''' the normative list is refilled for that type, and only then are the normative and diameter
    ''' indexes applied, each raising its own cascade.
    ''' </summary>
    Private Sub getSettings()
        ' Any failure, such as a stored index out of range for the current data, stops the restore
        ' at that step; the remaining controls keep the values they had.
        Try
            ComboNorma.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "Norme", CStr(0)))
            ' The stored text is converted implicitly to the integer component type.
            m_iIDComponent = GetSetting("IronPROXT-HRings", "HRings", "ComponentAct", "1")
            dropBtnHRing.Appearance.Image = getHRingImage(m_iIDComponent - 1)
            populateComboNormative()
            ComboNormative.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "IDNormative", CStr(0)))
            ComboDiamShaft.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "IDShaftDiam", CStr(0)))
            ComboDiamRing.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "IDTorusDiam", CStr(0)))
            TogglePNPrefix.Checked = (Val(GetSetting("IronPROXT-HRings", "HRings", "AddPrefix", CStr(0))) <> 0)
            ToggleBOM.Checked = (Val(GetSetting("IronPROXT-HRings", "HRings", "AddToBOM", CStr(1))) <> 0)
            ' Without a licence the part number stays manual (set on load).
            If Not m_bLicenseExpired Then ComboPNMode.SelectedIndex = Val(GetSetting("IronPROXT-HRings", "HRings", "PNMode", CStr(0)))
            txtBOMPrefix.Text = GetSetting("IronPROXT-HRings", "HRings", "PNPrefix", "")
            ComboPartName.SelectedIndex = GetSetting("IronPROXT-HRings", "HRings", "PartNameMode", CStr(0))
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Indexes are saved rather than values, so if a data file changes the same index may later
    ''' restore a different size.
    ''' </summary>
    Private Sub saveSettings()
        Try
            SaveSetting("IronPROXT-HRings", "Dialog", "Top", CStr(Me.Top))
            SaveSetting("IronPROXT-HRings", "Dialog", "Left", CStr(Me.Left))

            SaveSetting("IronPROXT-HRings", "HRings", "Norme", ComboNorma.SelectedIndex)
            SaveSetting("IronPROXT-HRings", "HRings", "ComponentAct", m_iIDComponent)
            SaveSetting("IronPROXT-HRings", "HRings", "IDNormative", ComboNormative.SelectedIndex)
            SaveSetting("IronPROXT-HRings", "HRings", "IDShaftDiam", ComboDiamShaft.SelectedIndex)
            SaveSetting("IronPROXT-HRings", "HRings", "IDTorusDiam", ComboDiamRing.SelectedIndex)
            ' CInt turns True into -1 and False into 0; getSettings treats any non-zero value as
            ' checked.
            SaveSetting("IronPROXT-HRings", "HRings", "AddPrefix", CInt(TogglePNPrefix.Checked))
            SaveSetting("IronPROXT-HRings", "HRings", "AddToBOM", CInt(ToggleBOM.Checked))
            SaveSetting("IronPROXT-HRings", "HRings", "PNMode", ComboPNMode.SelectedIndex)
            SaveSetting("IronPROXT-HRings", "HRings", "PNPrefix", txtBOMPrefix.Text)
            SaveSetting("IronPROXT-HRings", "HRings", "PartNameMode", ComboPartName.SelectedIndex)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 when nothing differs, 1 when the part must be rebuilt from the data file
    ''' (CreateInPart), and 2 when only the BOM fields need rewriting (setBOMInformations). Every
    ''' check that returns 1 comes before the first that returns 2, so a rebuild wins when several
    ''' fields changed at once.
    ''' </summary>
    Private Function GetUpdateMode() As Integer
        ' Without a part or a component there is nothing to compare, so a full build is requested.
        If m_objShapePart Is Nothing Then Return 1
        Dim oRecord As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim strDBFile As String = oRecord.FileDim
        If m_cCompToEdit Is Nothing Then Return 1
        If Not m_cCompToEdit.IDNormativa = m_iIDNorma Then Return 1
        If Not m_cCompToEdit.IDTypeComponent = m_iIDComponent Then Return 1
        If Not m_cCompToEdit.FileData = strDBFile Then Return 1
        ' The code is derived from both diameters, so a diameter change shows up here.
        If Not m_cCompToEdit.Code = txtCode.Text Then Return 1
        If Not m_cCompToEdit.Normative = oRecord.Name Then Return 1
        If Not m_cCompToEdit.FileMaterial = oRecord.FileMat Then Return 2
        If Not m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked Then Return 2
        If Not m_cCompToEdit.AddToBOM = ToggleBOM.Checked Then Return 2
        If Not m_cCompToEdit.PartNumberAuto = ComboPNMode.SelectedIndex Then Return 2
        If Not m_cCompToEdit.PartNameMode = ComboPartName.SelectedIndex Then Return 2

        If Not m_cCompToEdit.PartNumber = txtPN.Text Then Return 2
        If Not m_cCompToEdit.Description = txtDescr.Text Then Return 2
        If Not m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text Then Return 2

        Dim oCustom() As tCustomData = m_cCompToEdit.CustomData

        ' A component without custom data skips the grid comparison; a grid with more rows than
        ' the array (grown by updateDialog) counts as changed.
        If Not oCustom Is Nothing Then
            If GridCustom.Rows.Count > oCustom.Length Then Return 2
            For i As Integer = 0 To GridCustom.Rows.Count - 1
                ' The length check above ensures the array has an element for every grid row.
                If GridCustom.Rows(i).Cells(0).Value <> oCustom(i).strTitle Or _
                   GridCustom.Rows(i).Cells(1).Value <> oCustom(i).strValue Then Return 2
            Next i
        End If

        Return 0
    End Function

    Private Sub updateComponent()
        ' The mode must be computed before the component's fields are overwritten below, because
        ' it compares the controls with the stored values.
        Dim iUpdateMode As Integer = GetUpdateMode()
        Dim oRecord As NormativeData = CType(ComboNormative.SelectedItem, NormativeData)
        Dim strDBFile As String = oRecord.FileDim
        If m_cCompToEdit Is Nothing Then m_cCompToEdit = New AnTenuta
        If Not m_cCompToEdit Is Nothing Then
            m_cCompToEdit.IDNormativa = m_iIDNorma
            m_cCompToEdit.IDTypeComponent = m_iIDComponent
            m_cCompToEdit.FileData = strDBFile
            m_cCompToEdit.FileMaterial = oRecord.FileMat
            m_cCompToEdit.AddPrefixTOPartNumber = TogglePNPrefix.Checked
            m_cCompToEdit.AddToBOM = ToggleBOM.Checked
            m_cCompToEdit.Code = txtCode.Text
            m_cCompToEdit.PartNumberAuto = ComboPNMode.SelectedIndex

            m_cCompToEdit.Normative = oRecord.Name
            m_cCompToEdit.NormativeDescription = oRecord.Description
            m_cCompToEdit.PartNumber = txtPN.Text
            m_cCompToEdit.Description = txtDescr.Text

            m_cCompToEdit.PrefixPartNumber = txtBOMPrefix.Text
            m_cCompToEdit.PartNameMode = ComboPartName.SelectedIndex
            If Not m_bOnEdit Then
                ' In insertion mode the ID is read only once a part exists; in edit mode the part
                ' is always there.
                If Not m_objShapePart Is Nothing Then m_cCompToEdit.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
            Else
                m_cCompToEdit.CompUniqueID = Utils.GetUniqueIDOfComponent(m_objShapePart)
            End If
            ' The upper bound is the row count, so the array has one more element than the grid;
            ' with 25 rows it holds 26, and the last stays empty.
            Dim oCustom(GridCustom.Rows.Count) As tCustomData
            If Not oCustom Is Nothing Then
                For i As Integer = 0 To GridCustom.Rows.Count - 1
                    oCustom(i).strTitle = GridCustom.Rows(i).Cells(0).Value
                    oCustom(i).strValue = GridCustom.Rows(i).Cells(1).Value
                Next i
            End If
            m_cCompToEdit.CustomData = oCustom
            ' With no part yet, a new one is created under the placement's parent and moved and
            ' rotated to the placement. Otherwise mode 1 rebuilds the existing part and modes 0
            ' and 2 rewrite only its BOM information.
            If m_objShapePart Is Nothing Then
                m_objShapePart = m_cCompToEdit.Create(m_cPlacement.Parent)
                If Not m_objShapePart Is Nothing Then
                    'Piazzamento Inserimento
                    Utils.SetShapePosition(m_objShapePart, m_cPlacement.VecPosition.X, m_cPlacement.VecPosition.Y, m_cPlacement.VecPosition.Z)
                    Utils.SetShapeRotation(m_objShapePart, m_cPlacement.VecRotation.X, m_cPlacement.VecRotation.Y, m_cPlacement.VecRotation.Z, m_cPlacement.AngleRotation)
                End If
            Else
                If iUpdateMode = 1 Then
                    m_cCompToEdit.CreateInPart(m_objShapePart)
                Else
                    m_cCompToEdit.setBOMInformations(m_objShapePart)
                End If
            End If

            ' Values are read back from the component so anything it set while building the part
            ' is shown in the fields.
            m_cIZElement = m_cCompToEdit.IZElementPart

            txtDescr.Text = m_cCompToEdit.Description
            txtPN.Text = m_cCompToEdit.PartNumber
            oCustom = m_cCompToEdit.CustomData
            If Not oCustom Is Nothing Then
                For i As Integer = 0 To oCustom.Length - 1
                    ' Only entries with both a title and a value are written back; other rows keep
                    ' their grid contents.
                    If oCustom(i).strTitle <> "" And oCustom(i).strValue <> "" Then
                        GridCustom.Rows(i).Cells(0).Value = oCustom(i).strTitle
                        GridCustom.Rows(i).Cells(1).Value = oCustom(i).strValue
                    End If
                Next i
            End If
            ' Updates the page so the change appears in the scene.
            m_objShapePart.page.update()
        End If
    End Sub

    ''' <summary>
    ''' The component type and norm are taken from the edited ring before the combos are refilled,
    ''' because the lists depend on them. The norm combo shows the ring's norm when the list holds it.
    ''' </summary>
    Private Sub updateDialog()
        m_iIDComponent = m_cCompToEdit.IDTypeComponent
        m_iIDNorma = m_cCompToEdit.IDNormativa
        ' The guard keeps an out-of-range stored norm from raising an exception; the combo then
        ' keeps its current norm.
        If m_iIDNorma < ComboNorma.Items.Count Then ComboNorma.SelectedIndex = m_iIDNorma
        dropBtnHRing.Appearance.Image = getHRingImage(m_iIDComponent - 1)
        populateComboNormative()
        Dim iPos As Integer
        iPos = ComboNormative.FindStringExact(m_cCompToEdit.Normative)
        If iPos >= 0 Then
            ComboNormative.SelectedIndex = iPos
        End If
        ' Selecting the diameters below raises their handlers, which recompute txtCode from the
        ' table whenever the selection changes.
        txtCode.Text = m_cCompToEdit.Code
        ' The ring keeps its diameters in scene units; they are looked up in the table's unit. The
        ' diameter's ToString follows the current culture and may use a comma, while the combo
        ' items use a dot. FindString is a prefix match, so the first item starting with that text
        ' is taken.
        iPos = ComboDiamShaft.FindString(Math.Round(Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_cCompToEdit.ShaftDiameter, m_cCompToEdit.UnitOfMeasure), 3).ToString.Replace(",", "."))
        If iPos >= 0 Then
            ComboDiamShaft.SelectedIndex = iPos
        End If
        'Ricerca Toroide
        iPos = ComboDiamRing.FindString(Math.Round(Utils.ConvertFromPageUnitToUnit(m_objShapePart.page, m_cCompToEdit.RingDiameter, m_cCompToEdit.UnitOfMeasure), 3).ToString.Replace(",", "."))
        If iPos >= 0 Then
            ComboDiamRing.SelectedIndex = iPos
        End If
        TogglePNPrefix.Checked = m_cCompToEdit.AddPrefixTOPartNumber
        ToggleBOM.Checked = m_cCompToEdit.AddToBOM
        ' The part number and part name modes are restored as combo indexes, which also re-enables
        ' the matching fields.
        ComboPNMode.SelectedIndex = m_cCompToEdit.PartNumberAuto
        ComboPartName.SelectedIndex = m_cCompToEdit.PartNameMode

        txtBOMPrefix.Text = m_cCompToEdit.PrefixPartNumber
        txtDescr.Text = m_cCompToEdit.Description
        txtPN.Text = m_cCompToEdit.PartNumber
        m_cIZElement = m_cCompToEdit.IZElementPart

        Dim oCustom() As tCustomData
        oCustom = m_cCompToEdit.CustomData
        If Not oCustom Is Nothing Then
            For i As Integer = 0 To oCustom.Length - 1
                If oCustom(i).strTitle <> "" And oCustom(i).strValue <> "" Then

                    ' When an entry reaches the last row, five rows are added; with 25 rows, index
                    ' 24 grows the grid to 30.
                    If i >= GridCustom.RowCount - 1 Then
                        GridCustom.Rows.Add(5)
                    End If
                    GridCustom.Rows(i).Cells(0).Value = oCustom(i).strTitle
                    GridCustom.Rows(i).Cells(1).Value = oCustom(i).strValue
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Maps a 0-based component index to the matching radio button's image; any other value returns
    ''' Nothing.
    ''' </summary>
    Private Function getHRingImage(ByVal iID As Integer) As System.Drawing.Image
        Dim oImg As System.Drawing.Image = Nothing
        Select Case iID
            Case 0
                oImg = OptHRing1.Image
            Case 1
                oImg = OptHRing2.Image
            Case 2
                oImg = OptHRing3.Image
        End Select
        Return oImg
    End Function

End Class
